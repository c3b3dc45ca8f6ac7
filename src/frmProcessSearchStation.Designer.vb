<Global.Microsoft.VisualBasic.CompilerServices.DesignerGenerated()> _
Partial Class frmProcessSearchStation
    Inherits System.Windows.Forms.Form

    'Form overrides dispose to clean up the component list.
    <System.Diagnostics.DebuggerNonUserCode()> _
    Protected Overrides Sub Dispose(ByVal disposing As Boolean)
        If disposing AndAlso components IsNot Nothing Then
            components.Dispose()
        End If
        MyBase.Dispose(disposing)
    End Sub

    'Required by the Windows Form Designer
    Private components As System.ComponentModel.IContainer

    'NOTE: The following procedure is required by the Windows Form Designer
    'It can be modified using the Windows Form Designer.  
    'Do not modify it using the code editor.
    <System.Diagnostics.DebuggerStepThrough()> _
    Private Sub InitializeComponent()
        Dim resources As System.ComponentModel.ComponentResourceManager = New System.ComponentModel.ComponentResourceManager(GetType(frmProcessSearchStation))
        Me.prbSearch = New System.Windows.Forms.ProgressBar()
        Me.SuspendLayout()
        '
        'prbSearch
        '
        Me.prbSearch.Location = New System.Drawing.Point(7, 20)
        Me.prbSearch.Maximum = 499
        Me.prbSearch.Name = "prbSearch"
        Me.prbSearch.Size = New System.Drawing.Size(543, 23)
        Me.prbSearch.TabIndex = 2
        '
        'frmProcessSearchStation
        '
        Me.AutoScaleDimensions = New System.Drawing.SizeF(6.0!, 13.0!)
        Me.AutoScaleMode = System.Windows.Forms.AutoScaleMode.Font
        Me.ClientSize = New System.Drawing.Size(563, 63)
        Me.Controls.Add(Me.prbSearch)
        Me.Icon = CType(resources.GetObject("$this.Icon"), System.Drawing.Icon)
        Me.Name = "frmProcessSearchStation"
        Me.Text = "Searching for the device"
        Me.ResumeLayout(False)

    End Sub
    Friend WithEvents prbSearch As System.Windows.Forms.ProgressBar
End Class
