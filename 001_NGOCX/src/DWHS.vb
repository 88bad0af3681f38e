' Implements a unit converter form. On load it fills ListBox1 with eleven categories and builds a
' DataSet with one table per category, where each row pairs a conversion factor or code (DwData)
' with a display name (DwName), then copies that DataSet. Choosing a category binds its table from
' the original to ListBox2, the source unit, and from the copy to ListBox3, the target unit. A
' change to TextBox1, either unit list or NumericUpDown1 calls zh. zh converts through the table's
' first-row unit, or through Celsius for temperature, rounds with SsWr and writes to TextBox2.
Imports System.Data
Imports System.Math


Public Class DWHS

    ''' <summary>
    ''' Holds one table per category, each named by a short code. In every row, DwData says how many
    ''' of that unit make one unit of the table's first row, and DwName is the text shown in the
    ''' lists.
    ''' </summary>
    Dim dwDs As System.Data.DataSet '定义数据集
    ''' <summary>
    ''' An independent copy of dwDs, bound to ListBox3. Binding both lists to the same DataTable
    ''' would make them share one position on the form, so picking a source unit would also move the
    ''' target unit.
    ''' </summary>
    Dim dwDsN As System.Data.DataSet

    ''' <summary>
    ''' Builds the category list and every table once; the code below only reads the tables
    ''' afterwards.
    ''' </summary>
    Private Sub DWHS_Load(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles MyBase.Load
        ListBox1.Items.Add("压力单位")
        ListBox1.Items.Add("温度单位")
        ListBox1.Items.Add("长度单位")
        ListBox1.Items.Add("体积单位")
        ListBox1.Items.Add("体积流量单位")
        ListBox1.Items.Add("质量单位")
        ListBox1.Items.Add("质量流量单位")
        ListBox1.Items.Add("能量单位")
        ListBox1.Items.Add("能量流量单位")
        ListBox1.Items.Add("面积单位")
        ListBox1.Items.Add("时间单位")
        dwDs = New System.Data.DataSet '初始化实例
        dwDs.Tables.Add("CD") '添加表
        ' Columns added by name only are typed String, so DwData holds each factor as text, and zh
        ' turns it back into a number with CDbl.
        dwDs.Tables("CD").Columns.Add("DwData") '添加列
        dwDs.Tables("CD").Columns.Add("DwName")
        ' The base unit of length is the metre, and 1 m is 3.2808399 ft. So converting 5 ft gives
        ' 5 / 3.2808399 * 1 = 1.524 m in zh.
        dwDs.Tables("CD").Rows.Add(New Object() {1, "米(m)"})
        dwDs.Tables("CD").Rows.Add(New Object() {10, "分米(dm)"})
        dwDs.Tables("CD").Rows.Add(New Object() {100, "厘米(cm)"})
        dwDs.Tables("CD").Rows.Add(New Object() {1000, "毫米(mm)"})
        dwDs.Tables("CD").Rows.Add(New Object() {3.2808399, "英尺(ft)"})
        dwDs.Tables("CD").Rows.Add(New Object() {39.3700787401575, "英寸(in)"})
        dwDs.Tables("CD").Rows.Add(New Object() {0.001, "公里(km)"})
        dwDs.Tables("CD").Rows.Add(New Object() {0.000621371192, "英里(mile)"})
        dwDs.Tables("CD").Rows.Add(New Object() {0.546806649, "英寻(fm)"})
        dwDs.Tables("CD").Rows.Add(New Object() {0.000539956803455, "海里(nmile)"})
        dwDs.Tables("CD").Rows.Add(New Object() {10000000000.0, "埃(a)"})
        dwDs.Tables("CD").Rows.Add(New Object() {1.093613, "码(yd)"})
        dwDs.Tables("CD").Rows.Add(New Object() {39370.0787401575, "密尔(mil)"})
        dwDs.Tables.Add("TJ")
        dwDs.Tables("TJ").Columns.Add("DwData")
        dwDs.Tables("TJ").Columns.Add("DwName")
        dwDs.Tables("TJ").Rows.Add(New Object() {1, "立方米(m3)"})
        dwDs.Tables("TJ").Rows.Add(New Object() {1000, "升(L, dm3)"})
        dwDs.Tables("TJ").Rows.Add(New Object() {1000000, "立方厘米(cm3, ml, c.c)"})
        dwDs.Tables("TJ").Rows.Add(New Object() {35.3147, "立方英尺(ft3)"})
        dwDs.Tables("TJ").Rows.Add(New Object() {61023.7, "立方英寸(in3)"})
        dwDs.Tables("TJ").Rows.Add(New Object() {219.969, "英加仑(UKgal)"})
        dwDs.Tables("TJ").Rows.Add(New Object() {264.172, "美加仑(U.Sgal)"})
        dwDs.Tables("TJ").Rows.Add(New Object() {6.28994, "美油桶(USbbl)"})
        dwDs.Tables.Add("ZL")
        dwDs.Tables("ZL").Columns.Add("DwData")
        dwDs.Tables("ZL").Columns.Add("DwName")
        dwDs.Tables("ZL").Rows.Add(New Object() {1, "千克(公斤)(kg)"})
        dwDs.Tables("ZL").Rows.Add(New Object() {1000, "克(g)"})
        dwDs.Tables("ZL").Rows.Add(New Object() {1000000, "毫克(mg)"})
        dwDs.Tables("ZL").Rows.Add(New Object() {0.001, "吨(t)"})
        dwDs.Tables("ZL").Rows.Add(New Object() {0.000984207, "英吨(长吨)(UKton)"})
        dwDs.Tables("ZL").Rows.Add(New Object() {0.00110231, "美吨(短吨)(U.Ston)"})
        dwDs.Tables("ZL").Rows.Add(New Object() {2.20462, "磅(lb)"})
        dwDs.Tables("ZL").Rows.Add(New Object() {35.274, "盎司(oz)"})
        dwDs.Tables.Add("RL")
        dwDs.Tables("RL").Columns.Add("DwData")
        dwDs.Tables("RL").Columns.Add("DwName")
        dwDs.Tables("RL").Rows.Add(New Object() {1, "焦耳(J)"})
        dwDs.Tables("RL").Rows.Add(New Object() {0.000000377672, "马力小时(Hp·h)"})
        dwDs.Tables("RL").Rows.Add(New Object() {0.101972, "公斤力·米(kgf·m)"})
        dwDs.Tables("RL").Rows.Add(New Object() {0.00986923, "升·大气压(L·atm)"})
        dwDs.Tables("RL").Rows.Add(New Object() {10000000, "尔格(erg)"})
        dwDs.Tables("RL").Rows.Add(New Object() {0.000238846, "千卡(kacl)"})
        dwDs.Tables("RL").Rows.Add(New Object() {0.000000277778, "千瓦小时(kW·h)"})
        dwDs.Tables("RL").Rows.Add(New Object() {0.000000372506, "英马力小时(UKHp·h)"})
        dwDs.Tables("RL").Rows.Add(New Object() {0.737562, "英尺·磅力(ft·lbf)"})
        dwDs.Tables("RL").Rows.Add(New Object() {0.000947813, "英热单位(BTU)"})
        dwDs.Tables.Add("NLLL")
        dwDs.Tables("NLLL").Columns.Add("DwData")
        dwDs.Tables("NLLL").Columns.Add("DwName")
        dwDs.Tables("NLLL").Rows.Add(New Object() {1, "兆焦/秒(MJ/s)"})
        dwDs.Tables("NLLL").Rows.Add(New Object() {3600, "兆焦/小时(MJ/h)"})
        dwDs.Tables("NLLL").Rows.Add(New Object() {86400, "兆焦/天(MJ/d)"})
        dwDs.Tables("NLLL").Rows.Add(New Object() {238.846, "千卡/秒(kcal/s)"})
        dwDs.Tables("NLLL").Rows.Add(New Object() {859845.6, "千卡/小时(kcal/h)"})
        dwDs.Tables("NLLL").Rows.Add(New Object() {947.813, "英热单位/秒(BTU/s)"})
        dwDs.Tables("NLLL").Rows.Add(New Object() {3412126.8, "英热单位/小时(BTU/h)"})
        dwDs.Tables.Add("ZLLL")
        dwDs.Tables("ZLLL").Columns.Add("DwData")
        dwDs.Tables("ZLLL").Columns.Add("DwName")
        dwDs.Tables("ZLLL").Rows.Add(New Object() {1, "千克(公斤)/秒(kg/s)"})
        dwDs.Tables("ZLLL").Rows.Add(New Object() {60, "千克(公斤)/分(kg/Min)"})
        dwDs.Tables("ZLLL").Rows.Add(New Object() {3600, "千克(公斤)/时(kg/h)"})
        dwDs.Tables("ZLLL").Rows.Add(New Object() {2.20462, "磅/秒(lb/s)"})
        dwDs.Tables("ZLLL").Rows.Add(New Object() {132.2772, "磅/分(lb/Min)"})
        dwDs.Tables("ZLLL").Rows.Add(New Object() {7936.632, "磅/时(lb/h)"})
        dwDs.Tables("ZLLL").Rows.Add(New Object() {3.6, "吨/时(t/h)"})
        dwDs.Tables("ZLLL").Rows.Add(New Object() {3.543145, "英吨(长吨)/时(UKton/h)"})
        dwDs.Tables("ZLLL").Rows.Add(New Object() {3.968316, "美吨(短吨)/小时(U.Ston/h)"})
        dwDs.Tables.Add("TJLL")
        dwDs.Tables("TJLL").Columns.Add("DwData")
        dwDs.Tables("TJLL").Columns.Add("DwName")
        dwDs.Tables("TJLL").Rows.Add(New Object() {1, "立方米/秒(m3/s)"})
        ' This row's unit counts ten thousands of cubic metres per day: 1 m3/s is 86400 m3/d,
        ' which is 8.64 of these units.
        dwDs.Tables("TJLL").Rows.Add(New Object() {8.64, "万立方米/天(m3/d)"})
        dwDs.Tables("TJLL").Rows.Add(New Object() {3600, "立方米/时(m3/h)"})
        dwDs.Tables("TJLL").Rows.Add(New Object() {60, "立方米/分(m3/Min)"})
        dwDs.Tables("TJLL").Rows.Add(New Object() {3600000, "升/时(L/h)"})
        dwDs.Tables("TJLL").Rows.Add(New Object() {60000, "升/分(L/Min)"})
        dwDs.Tables("TJLL").Rows.Add(New Object() {1000, "升/秒(L/s)"})
        dwDs.Tables("TJLL").Rows.Add(New Object() {127132.92, "立方英尺/时(ft3/h)"})
        dwDs.Tables("TJLL").Rows.Add(New Object() {2118.882, "立方英尺/分(ft3/Min)"})
        dwDs.Tables("TJLL").Rows.Add(New Object() {3051190.08, "立方英尺/天(ft3/d)"})
        dwDs.Tables("TJLL").Rows.Add(New Object() {35.3147, "立方英尺/秒(ft3/s)"})
        dwDs.Tables("TJLL").Rows.Add(New Object() {219.969, "英加仑/秒(UKgal/s)"})
        dwDs.Tables("TJLL").Rows.Add(New Object() {264.172, "美加仑/秒(U.Sgal/s)"})
        dwDs.Tables("TJLL").Rows.Add(New Object() {6.28994, "美油桶/秒(USbbl/s)"})
        dwDs.Tables.Add("YL")
        dwDs.Tables("YL").Columns.Add("DwData")
        dwDs.Tables("YL").Columns.Add("DwName")
        dwDs.Tables("YL").Rows.Add(New Object() {1, "帕(Pa)"})
        dwDs.Tables("YL").Rows.Add(New Object() {0.001, "千帕(kPa)"})
        dwDs.Tables("YL").Rows.Add(New Object() {0.000001, "兆帕(MPa)"})
        dwDs.Tables("YL").Rows.Add(New Object() {0.00000986923266716013, "标准大气压(atm)"})
        dwDs.Tables("YL").Rows.Add(New Object() {0.01, "毫巴(mbar)"})
        dwDs.Tables("YL").Rows.Add(New Object() {0.00001, "巴(bar)"})
        dwDs.Tables("YL").Rows.Add(New Object() {0.101971621, "千克力/平方米(kgf/m2)"})
        dwDs.Tables("YL").Rows.Add(New Object() {0.0000101972, "千克力/平方厘米(kgf/cm2)"})
        dwDs.Tables("YL").Rows.Add(New Object() {0.007500638, "毫米汞柱(mmHg)"})
        dwDs.Tables("YL").Rows.Add(New Object() {0.101972, "毫米水柱4℃(mmH2O)"})
        dwDs.Tables("YL").Rows.Add(New Object() {0.000145038, "磅/平方英寸(psi)"})
        dwDs.Tables.Add("MJ")
        dwDs.Tables("MJ").Columns.Add("DwData")
        dwDs.Tables("MJ").Columns.Add("DwName")
        dwDs.Tables("MJ").Rows.Add(New Object() {1, "平方米(m2)"})
        dwDs.Tables("MJ").Rows.Add(New Object() {100, "平方分米(dm2)"})
        dwDs.Tables("MJ").Rows.Add(New Object() {10000, "平方厘米(cm2)"})
        dwDs.Tables("MJ").Rows.Add(New Object() {1000000, "平方毫米(mm2)"})
        dwDs.Tables("MJ").Rows.Add(New Object() {10.7639104, "平方英尺(ft2)"})
        dwDs.Tables("MJ").Rows.Add(New Object() {1550.0031, "平方英寸(in2)"})
        dwDs.Tables("MJ").Rows.Add(New Object() {0.000001, "平方公里(km2)"})
        dwDs.Tables("MJ").Rows.Add(New Object() {0.0001, "公顷(ha)"})
        dwDs.Tables("MJ").Rows.Add(New Object() {0.01, "公亩(are)"})
        dwDs.Tables("MJ").Rows.Add(New Object() {0.0002471, "英亩(acre)"})
        dwDs.Tables("MJ").Rows.Add(New Object() {0.000000386102158, "平方英里(sq -mile)"})
        dwDs.Tables("MJ").Rows.Add(New Object() {1.19599, "平方码(yd2)"})
        dwDs.Tables.Add("SJ")
        dwDs.Tables("SJ").Columns.Add("DwData")
        dwDs.Tables("SJ").Columns.Add("DwName")
        ' Time is based on the hour, not the second, so a day is 1/24. For example, 3 days become
        ' 3 / 0.0416666666666667 * 1 = 72 hours.
        dwDs.Tables("SJ").Rows.Add(New Object() {1, "小时(Hour)"})
        dwDs.Tables("SJ").Rows.Add(New Object() {60, "分钟(minutes"})
        dwDs.Tables("SJ").Rows.Add(New Object() {0.0416666666666667, "天(day)"})
        dwDs.Tables("SJ").Rows.Add(New Object() {3600, "秒(second)"})
        dwDs.Tables.Add("WD")
        dwDs.Tables("WD").Columns.Add("DwData")
        dwDs.Tables("WD").Columns.Add("DwName")
        ' Temperature rows hold codes 1 to 4 rather than factors, because these scales differ by
        ' an offset as well as a ratio; zh recognises the codes by value.
        dwDs.Tables("WD").Rows.Add(New Object() {1, "摄氏度(℃)"})
        dwDs.Tables("WD").Rows.Add(New Object() {2, "热力学温度(K)"})
        dwDs.Tables("WD").Rows.Add(New Object() {3, "华氏度(°F)"})
        dwDs.Tables("WD").Rows.Add(New Object() {4, "°R"})
        ' The copy is taken after every table is filled, so dwDsN has the same rows under the same
        ' table names.
        dwDsN = dwDs.Copy()
    End Sub

    ''' <summary>
    ''' The Case numbers follow the order in which items were added to ListBox1, not the order the
    ''' tables were built. Index 0 is pressure (YL), and index 1 is temperature (WD), which zh also
    ''' tests by index. With no selection, SelectedIndex is -1, which matches no Case, so nothing is
    ''' rebound.
    ''' </summary>
    Private Sub ListBox1_SelectedIndexChanged(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles ListBox1.SelectedIndexChanged
        Select Case ListBox1.SelectedIndex '显示单位
            Case 0
                Call CopyItem(dwDs.Tables("YL"), dwDsN.Tables("YL"))
            Case 1
                Call CopyItem(dwDs.Tables("WD"), dwDsN.Tables("WD"))
            Case 2
                Call CopyItem(dwDs.Tables("CD"), dwDsN.Tables("CD"))
            Case 3
                Call CopyItem(dwDs.Tables("TJ"), dwDsN.Tables("TJ"))
            Case 4
                Call CopyItem(dwDs.Tables("TJLL"), dwDsN.Tables("TJLL"))
            Case 5
                Call CopyItem(dwDs.Tables("ZL"), dwDsN.Tables("ZL"))
            Case 6
                Call CopyItem(dwDs.Tables("ZLLL"), dwDsN.Tables("ZLLL"))
            Case 7
                Call CopyItem(dwDs.Tables("RL"), dwDsN.Tables("RL"))
            Case 8
                Call CopyItem(dwDs.Tables("NLLL"), dwDsN.Tables("NLLL"))
            Case 9
                Call CopyItem(dwDs.Tables("MJ"), dwDsN.Tables("MJ"))
            Case 10
                Call CopyItem(dwDs.Tables("SJ"), dwDsN.Tables("SJ"))
        End Select
    End Sub

    ''' <summary>
    ''' Binds the category's original table to ListBox2 and its copy to ListBox3, showing DwName and
    ''' using DwData as SelectedValue. Between setting DataSource and ValueMember, SelectedValue is
    ''' a whole row; zh rejects that as non-numeric and answers with "".
    ''' </summary>
    Private Sub CopyItem(ByVal tempTable1 As System.Data.DataTable, ByVal tempTable2 As System.Data.DataTable)
        ListBox2.DataSource = tempTable1
        ListBox2.DisplayMember = "DwName"
        ListBox2.ValueMember = "DwData"
        ListBox3.DataSource = tempTable2
        ListBox3.DisplayMember = "DwName"
        ListBox3.ValueMember = "DwData"
        ' Both lists start on the first row, whose DwData is 1 in every table, so a new category
        ' begins as a same-unit conversion.
        ListBox2.SelectedIndex = 0
        ListBox3.SelectedIndex = 0
    End Sub

    ''' <summary>
    ''' Rounds value to weishu decimal places, with exact halves going up. It scales to a whole
    ''' number, corrects the Long conversion's round-to-even, then scales back. Any error, such as a
    ''' scaled value too large for a Long (1E+20 with weishu 2 gives 1E+22), jumps to ssa and
    ''' returns value unrounded.
    ''' </summary>
    Private Function SsWr(ByRef value As Double, ByRef weishu As Integer) As Double
        On Error GoTo ssa
        Dim nextDigit As Double
        Dim scaled As Long
        ' Assigning to a Long rounds to the nearest whole number, with halves going to the even
        ' one, so scaled is already rounded here rather than cut off. E.g. value 1.23456 with
        ' weishu 2 gives 123.456, so scaled is 123.
        scaled = value * (10 ^ weishu) '保留第weishu位,放大
        ' The leftover lies between -0.5 and 0.5, so nextDigit reaches 5 only on an exact half that
        ' the Long conversion rounded down to even. E.g. 0.125 with weishu 2 gives 12.5, so scaled
        ' is 12 and nextDigit is 5; scaled then becomes 13 and the result is 0.13.
        nextDigit = Int((value * (10 ^ weishu) - scaled) * 10)
        If nextDigit >= 5 Then '4舍5入
            scaled = scaled + 1
        End If
        SsWr = scaled / (10 ^ weishu) '缩小
        Exit Function
ssa:
        SsWr = value
    End Function

    ''' <summary>
    ''' Converts the value in TextBox1 from the unit selected in ListBox2 to the one selected in
    ''' ListBox3, rounded to weishu decimal places. Returns "" when the value or a unit's DwData is
    ''' not a number, as while a list is still being bound.
    ''' </summary>
    Private Function zh(ByVal weishu As Integer) As String
        Dim value As Double
        Dim dw1 As Double
        Dim dw2 As Double
        If Not (IsNumeric(TextBox1.Text) And IsNumeric(ListBox2.SelectedValue) And IsNumeric(ListBox3.SelectedValue)) Then
            Return ""
        End If
        ' CDbl parses with the current culture's number format, the same format IsNumeric accepted
        ' above.
        value = CDbl(TextBox1.Text)
        dw1 = CDbl(ListBox2.SelectedValue)
        dw2 = CDbl(ListBox3.SelectedValue)
        ' Temperature is detected by ListBox1's index, not by table, so index 1 must stay the
        ' temperature entry. Its values pass through Celsius because the scales have different
        ' zeros.
        If ListBox1.SelectedIndex = 1 Then '温度: DwData 1..4 是℃、K、°F、°R的代码
            ' Code 1 (Celsius) needs no step and matches no Case. For example, 212 °F gives (212 -
            ' 32) * 5 / 9 = 100 °C, and 491.67 °R gives 491.67 * 5 / 9 - 273.15 = 0 °C.
            Select Case dw1 '先换算为℃
                Case 2
                    value = value - 273.15
                Case 3
                    value = (value - 32) * 5 / 9
                Case 4
                    value = value * 5 / 9 - 273.15
            End Select
            ' For example, 100 °C becomes 373.15 in K, and (100 + 273.15) * 9 / 5 = 671.67 in °R.
            Select Case dw2 '再换算为新单位
                Case 2
                    value = value + 273.15
                Case 3
                    value = value * 9 / 5 + 32
                Case 4
                    value = (value + 273.15) * 9 / 5
            End Select
        Else
            ' Dividing by the source factor gives the amount in the first-row unit, and
            ' multiplying by the target factor gives the new unit. For example, 2 km is 2 / 0.001
            ' = 2000 m, and 2000 * 3.2808399 ≈ 6561.68 ft.
            value = value / dw1 * dw2 '先换算为第一行单位,再换算为新单位
        End If
        ' CStr prints the Double in its shortest form, so trailing zeros are dropped: a result of
        ' 1.50 with two places shows as 1.5.
        Return CStr(SsWr(value, weishu))
    End Function

    Private Sub ListBox2_SelectedIndexChanged(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles ListBox2.SelectedIndexChanged
        ' NumericUpDown1 supplies the number of decimal places; its Decimal Value is narrowed to
        ' the Integer weishu at the call.
        TextBox2.Text = zh(NumericUpDown1.Value)
    End Sub

    Private Sub ListBox3_SelectedIndexChanged(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles ListBox3.SelectedIndexChanged
        TextBox2.Text = zh(NumericUpDown1.Value)
    End Sub

    ''' <summary>
    ''' Each change to this text, either unit list or NumericUpDown1 rebuilds TextBox2 through zh,
    ''' so clearing or mistyping TextBox1 empties the result.
    ''' </summary>
    Private Sub TextBox1_TextChanged(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles TextBox1.TextChanged
        TextBox2.Text = zh(NumericUpDown1.Value)
    End Sub

    ''' <summary>
    ''' Changing the places recomputes from TextBox1, not from the already rounded TextBox2, so
    ''' lowering and then raising the places loses no precision.
    ''' </summary>
    Private Sub NumericUpDown1_ValueChanged(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles NumericUpDown1.ValueChanged
        TextBox2.Text = zh(NumericUpDown1.Value)
    End Sub

End Class
