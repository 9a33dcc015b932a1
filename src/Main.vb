Module Program

    Private WithEvents Form As Watch

    Sub Main()
        Form = New Watch
        Application.Run(Form)
    End Sub

    ' Hands the chosen auction on: its ID goes to standard output.
    Private Sub Form_MClose() Handles Form.MClose
        Console.WriteLine(Form.ListView1.SelectedItems(0).SubItems(1).Text)
    End Sub

End Module
