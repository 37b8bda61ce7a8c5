Module Program
    ' Modal, so the Escape that hides Form2 ends the loop and the program with it.
    Sub Main()
        Form2.ShowDialog()
    End Sub
End Module
