' A host Form with one DWHS unit-conversion control.
Module Program
    Sub Main()
        Dim f As New Form
        f.Controls.Add(New NG_OCX.DWHS)
        f.AutoSize = True
        Application.Run(f)
    End Sub
End Module
