''' <summary>
''' The 記載事項 dialog: Form1 fills it with the drawing name and the proposed scale or scales,
''' shows it modally and, when flg is 1, reads the boxes back and writes the frame.
''' </summary>
Public Class Form2
    ''' <summary>
    ''' 1 after OK, 0 after Cancel.
    ''' </summary>
    Public flg As Integer

    Private Sub Button1_Click(sender As Object, e As EventArgs) Handles Button1.Click
        flg = 1
        Close()
    End Sub

    Private Sub Button2_Click(sender As Object, e As EventArgs) Handles Button2.Click
        flg = 0
        Close()
    End Sub
End Class
