''' <summary>
''' Progress window shown during the slave scan, opening at position 50, 100.
''' </summary>
Public Class frmProcessSearchStation

    Private Sub frmProcessSearchStation_Load(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles MyBase.Load
        Me.Location = New Point(50, 100)
    End Sub
End Class
