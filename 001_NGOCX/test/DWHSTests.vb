' Drives a real DWHS on a shown Form through its own lists and boxes, as a user does.
Public Class DWHSTests

    Private Shared Function ShowDwhs() As UserControl
        Dim f As New Form
        Dim d As New NG_OCX.DWHS
        f.Controls.Add(d)
        f.Show()
        Application.DoEvents()
        Return d
    End Function

    ' Picks the quantity in ListBox1 and the units in ListBox2 and ListBox3, then types value.
    Private Shared Function Convert(ByVal d As UserControl, ByVal kind As Integer, ByVal fromUnit As Integer, ByVal toUnit As Integer, ByVal value As String) As String
        CType(d.Controls("ListBox1"), ListBox).SelectedIndex = kind
        CType(d.Controls("ListBox2"), ListBox).SelectedIndex = fromUnit
        CType(d.Controls("ListBox3"), ListBox).SelectedIndex = toUnit
        d.Controls("TextBox1").Text = value
        Return d.Controls("TextBox2").Text
    End Function

    <Fact>
    Public Sub ConvertsBetweenUnitsOfOneQuantity()
        Dim d As UserControl = ShowDwhs()
        Assert.Equal("6.5617", Convert(d, 2, 0, 4, "2"))          'm -> ft
        Assert.Equal("1.2427", Convert(d, 2, 6, 7, "2"))          'km -> mile
        Assert.Equal("3051190.08", Convert(d, 4, 0, 9, "1"))      'm3/s -> ft3/d
        d.FindForm().Close()
    End Sub

    <Fact>
    Public Sub ConvertsTemperatureThroughCelsius()
        Dim d As UserControl = ShowDwhs()
        Assert.Equal("212", Convert(d, 1, 0, 2, "100"))           '°C -> °F
        Assert.Equal("373.15", Convert(d, 1, 0, 1, "100"))        '°C -> K
        Assert.Equal("671.67", Convert(d, 1, 2, 3, "212"))        '°F -> °R
        Assert.Equal("100", Convert(d, 1, 3, 0, "671.67"))        '°R -> °C
        d.FindForm().Close()
    End Sub

    <Fact>
    Public Sub RoundsToTheChosenDecimals()
        Dim d As UserControl = ShowDwhs()
        Assert.Equal("6.5617", Convert(d, 2, 0, 4, "2"))
        CType(d.Controls("NumericUpDown1"), NumericUpDown).Value = 2
        Assert.Equal("6.56", d.Controls("TextBox2").Text)
        Assert.Equal("0.13", Convert(d, 2, 0, 0, "0.125"))        'an exact half rounds up
        d.FindForm().Close()
    End Sub

    <Fact>
    Public Sub LeavesTheResultEmptyForAValueThatIsNotANumber()
        Dim d As UserControl = ShowDwhs()
        Assert.Equal("6.5617", Convert(d, 2, 0, 4, "2"))
        d.Controls("TextBox1").Text = ""
        Assert.Equal("", d.Controls("TextBox2").Text)
        d.Controls("TextBox1").Text = "abc"
        Assert.Equal("", d.Controls("TextBox2").Text)
        d.FindForm().Close()
    End Sub

End Class
