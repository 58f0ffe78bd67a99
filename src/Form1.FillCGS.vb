' Fills a fixed block of an Excel cost-of-goods-sold worksheet for one year, month and branch.
' FillCGS pairs each report row with an account code and asks GetCGS for that code's quantity
' ("WT") and amount ("AMT"). It writes the two results into the caller-chosen quantity and amount
' columns of that row. Every GetCGS call receives the caller's Year, Month and Branch unchanged,
' while the row numbers and codes are fixed here, so moving rows in the Excel template means
' editing them in this code. No cell is written twice, so the order of the writes does not change
' the result.
Imports System.Data.SqlClient
Imports Microsoft.Office.Interop.Excel

Partial Public Class Form1
#Region "追加ロジック"
    ''' -----------------------------------------------------------------------------
    ''' <summary>
    ''' FillCGS : EXCELシートCGS項目を入力します。
    ''' </summary>
    ''' <param name="sheet">書き込み先のシート</param>
    ''' <param name="WT_Field">数量を入力するカラム</param>
    ''' <param name="AMT_Field">金額を入力するカラム</param>
    ''' <param name="Year">対象年</param>
    ''' <param name="Month">対象月</param>
    ''' <param name="Branch">対象支店</param>
    ''' -----------------------------------------------------------------------------
    Private Sub FillCGS(ByVal sheet As Microsoft.Office.Interop.Excel.Worksheet, ByVal WT_Field As String, ByVal AMT_Field As String, ByVal Year As String, ByVal Month As String, ByVal Branch As String)

        'Ⅰ期首商品(製品)たな卸高
        sheet.Range(WT_Field & "7").Value = GetCGS(Year, Month, Branch, "P00001", "WT")
        ' Cell addresses come from joining a column letter and a row number, so with WT_Field "C"
        ' and AMT_Field "D" this pair writes C7 and D7; the column arguments must be bare letters,
        ' since passing "C1" would silently turn row 7 into C17.
        sheet.Range(AMT_Field & "7").Value = GetCGS(Year, Month, Branch, "P00001", "AMT")

        '1.仕入高
        sheet.Range(WT_Field & "9").Value = GetCGS(Year, Month, Branch, "311100", "WT")
        ' Each row makes two separate GetCGS calls, one per measure, and one FillCGS run makes 89
        ' such calls in total.
        sheet.Range(AMT_Field & "9").Value = GetCGS(Year, Month, Branch, "311100", "AMT")

        'a.打綿工賃
        sheet.Range(WT_Field & "12").Value = GetCGS(Year, Month, Branch, "311315", "WT")
        sheet.Range(AMT_Field & "12").Value = GetCGS(Year, Month, Branch, "311315", "AMT")

        'b.荷造費
        sheet.Range(WT_Field & "13").Value = GetCGS(Year, Month, Branch, "311200", "WT")
        sheet.Range(AMT_Field & "13").Value = GetCGS(Year, Month, Branch, "311200", "AMT")

        'ｲ.材料費

        'イ-1.原綿
        sheet.Range(WT_Field & "14").Value = GetCGS(Year, Month, Branch, "311201", "WT")
        ' Headings such as the materials group above have no GetCGS call of their own, so FillCGS
        ' writes no subtotals; rows it does not list, including row 23 between e-1 and e-2, keep
        ' whatever the template holds.
        sheet.Range(AMT_Field & "14").Value = GetCGS(Year, Month, Branch, "311201", "AMT")

        'イ-2.紡出糸
        sheet.Range(WT_Field & "15").Value = GetCGS(Year, Month, Branch, "311300", "WT")
        ' Account code 311300 is read here for row 15 and again for row 21, so for a given period
        ' and branch both rows receive the same quantity and amount figures.
        sheet.Range(AMT_Field & "15").Value = GetCGS(Year, Month, Branch, "311300", "AMT")

        'c.消費資材・副資材

        'c-1.三角袋
        sheet.Range(WT_Field & "16").Value = GetCGS(Year, Month, Branch, "311301", "WT")
        sheet.Range(AMT_Field & "16").Value = GetCGS(Year, Month, Branch, "311301", "AMT")

        'c-2.ベール掛け
        sheet.Range(WT_Field & "17").Value = GetCGS(Year, Month, Branch, "311302", "WT")
        sheet.Range(AMT_Field & "17").Value = GetCGS(Year, Month, Branch, "311302", "AMT")

        'c-3.ガラ袋
        sheet.Range(WT_Field & "18").Value = GetCGS(Year, Month, Branch, "311303", "WT")
        sheet.Range(AMT_Field & "18").Value = GetCGS(Year, Month, Branch, "311303", "AMT")

        'c-4.バインダー
        sheet.Range(WT_Field & "19").Value = GetCGS(Year, Month, Branch, "311304", "WT")
        sheet.Range(AMT_Field & "19").Value = GetCGS(Year, Month, Branch, "311304", "AMT")

        'c-5.包装資材
        sheet.Range(WT_Field & "20").Value = GetCGS(Year, Month, Branch, "311305", "WT")
        sheet.Range(AMT_Field & "20").Value = GetCGS(Year, Month, Branch, "311305", "AMT")

        'd.製品商品
        sheet.Range(WT_Field & "21").Value = GetCGS(Year, Month, Branch, "311300", "WT")
        sheet.Range(AMT_Field & "21").Value = GetCGS(Year, Month, Branch, "311300", "AMT")

        'e.糸類

        'e-1.メニーコーン
        sheet.Range(WT_Field & "22").Value = GetCGS(Year, Month, Branch, "311308", "WT")
        sheet.Range(AMT_Field & "22").Value = GetCGS(Year, Month, Branch, "311308", "AMT")

        'e-2.バックコーン
        sheet.Range(WT_Field & "24").Value = GetCGS(Year, Month, Branch, "311309", "WT")
        sheet.Range(AMT_Field & "24").Value = GetCGS(Year, Month, Branch, "311309", "AMT")

        'e-3.ダブレット
        sheet.Range(WT_Field & "25").Value = GetCGS(Year, Month, Branch, "311306", "WT")
        sheet.Range(AMT_Field & "25").Value = GetCGS(Year, Month, Branch, "311306", "AMT")

        'e-4.打込糸
        sheet.Range(WT_Field & "26").Value = GetCGS(Year, Month, Branch, "311310", "WT")
        sheet.Range(AMT_Field & "26").Value = GetCGS(Year, Month, Branch, "311310", "AMT")

        'e-5.結束糸
        sheet.Range(WT_Field & "27").Value = GetCGS(Year, Month, Branch, "311307", "WT")
        sheet.Range(AMT_Field & "27").Value = GetCGS(Year, Month, Branch, "311307", "AMT")

        'e-6.毛織物
        sheet.Range(WT_Field & "28").Value = GetCGS(Year, Month, Branch, "311311", "WT")
        sheet.Range(AMT_Field & "28").Value = GetCGS(Year, Month, Branch, "311311", "AMT")

        'e-7.テーカップ
        sheet.Range(WT_Field & "29").Value = GetCGS(Year, Month, Branch, "311312", "WT")
        sheet.Range(AMT_Field & "29").Value = GetCGS(Year, Month, Branch, "311312", "AMT")

        'e-8.雑糸
        sheet.Range(WT_Field & "30").Value = GetCGS(Year, Month, Branch, "311399", "WT")
        sheet.Range(AMT_Field & "30").Value = GetCGS(Year, Month, Branch, "311399", "AMT")

        '2.外注工賃
        sheet.Range(WT_Field & "33").Value = GetCGS(Year, Month, Branch, "331100", "WT")
        sheet.Range(AMT_Field & "33").Value = GetCGS(Year, Month, Branch, "331100", "AMT")

        '3.期首仕掛品たな卸高
        sheet.Range(WT_Field & "40").Value = GetCGS(Year, Month, Branch, "S00001", "WT")
        sheet.Range(AMT_Field & "40").Value = GetCGS(Year, Month, Branch, "S00001", "AMT")

        'Ⅱ当期製造原価

        '1.材料費
        sheet.Range(WT_Field & "41").Value = GetCGS(Year, Month, Branch, "431210", "WT")
        ' Rows 41 to 54 take one 4312xx code each, but the codes are not in row order (431221 is
        ' on row 42, 431225 on row 51), so match a row to its code by reading these pairs rather
        ' than assuming a sequence.
        sheet.Range(AMT_Field & "41").Value = GetCGS(Year, Month, Branch, "431210", "AMT")

        '2.労務費
        sheet.Range(WT_Field & "42").Value = GetCGS(Year, Month, Branch, "431221", "WT")
        sheet.Range(AMT_Field & "42").Value = GetCGS(Year, Month, Branch, "431221", "AMT")

        'a.給料手当
        sheet.Range(WT_Field & "43").Value = GetCGS(Year, Month, Branch, "431233", "WT")
        sheet.Range(AMT_Field & "43").Value = GetCGS(Year, Month, Branch, "431233", "AMT")

        'b.賞与
        sheet.Range(WT_Field & "44").Value = GetCGS(Year, Month, Branch, "431222", "WT")
        sheet.Range(AMT_Field & "44").Value = GetCGS(Year, Month, Branch, "431222", "AMT")

        'c.法定福利費
        sheet.Range(WT_Field & "45").Value = GetCGS(Year, Month, Branch, "431224", "WT")
        sheet.Range(AMT_Field & "45").Value = GetCGS(Year, Month, Branch, "431224", "AMT")

        'd.退職金
        sheet.Range(WT_Field & "46").Value = GetCGS(Year, Month, Branch, "431223", "WT")
        sheet.Range(AMT_Field & "46").Value = GetCGS(Year, Month, Branch, "431223", "AMT")

        'e.賃貸料
        sheet.Range(WT_Field & "47").Value = GetCGS(Year, Month, Branch, "431226", "WT")
        sheet.Range(AMT_Field & "47").Value = GetCGS(Year, Month, Branch, "431226", "AMT")

        'f.AD給料
        sheet.Range(WT_Field & "48").Value = GetCGS(Year, Month, Branch, "431227", "WT")
        sheet.Range(AMT_Field & "48").Value = GetCGS(Year, Month, Branch, "431227", "AMT")

        'g.AD賞与
        sheet.Range(WT_Field & "49").Value = GetCGS(Year, Month, Branch, "431228", "WT")
        sheet.Range(AMT_Field & "49").Value = GetCGS(Year, Month, Branch, "431228", "AMT")

        'h.AD補充
        sheet.Range(WT_Field & "50").Value = GetCGS(Year, Month, Branch, "431229", "WT")
        sheet.Range(AMT_Field & "50").Value = GetCGS(Year, Month, Branch, "431229", "AMT")

        'i.管理者給料
        sheet.Range(WT_Field & "51").Value = GetCGS(Year, Month, Branch, "431225", "WT")
        sheet.Range(AMT_Field & "51").Value = GetCGS(Year, Month, Branch, "431225", "AMT")

        '3.外注工賃
        sheet.Range(WT_Field & "52").Value = GetCGS(Year, Month, Branch, "431230", "WT")
        sheet.Range(AMT_Field & "52").Value = GetCGS(Year, Month, Branch, "431230", "AMT")

        '4.経費

        '4.経費(製品費用)
        sheet.Range(WT_Field & "53").Value = GetCGS(Year, Month, Branch, "431240", "WT")
        sheet.Range(AMT_Field & "53").Value = GetCGS(Year, Month, Branch, "431240", "AMT")

        '4.経費(販管費からの振替)
        sheet.Range(WT_Field & "54").Value = GetCGS(Year, Month, Branch, "431250", "WT")
        sheet.Range(AMT_Field & "54").Value = GetCGS(Year, Month, Branch, "431250", "AMT")

        '5.期首半製品・仕掛品たな卸高

        sheet.Range(WT_Field & "55").Value = Val(GetCGS(Year, Month, Branch, "S00003", "WT")) + Val(GetCGS(Year, Month, Branch, "S00005", "WT"))
        ' Rows 55 and 56 each combine two codes, so the four results are passed through Val and
        ' added, giving a Double; returns of "120" and "30" put 150 in the cell. Val reads only
        ' the leading numeric part and gives 0 for text that does not start with a number, so a
        ' value formatted as "1,200" counts as 1 here, while single-code rows write GetCGS's value
        ' as returned.
        sheet.Range(AMT_Field & "55").Value = Val(GetCGS(Year, Month, Branch, "S00003", "AMT")) + Val(GetCGS(Year, Month, Branch, "S00005", "AMT"))

        '5.期首半製品・仕掛品たな卸高
        sheet.Range(WT_Field & "56").Value = Val(GetCGS(Year, Month, Branch, "S00004", "WT")) + Val(GetCGS(Year, Month, Branch, "S00002", "WT"))
        ' Same combination as the row above, using S00004 with S00002; the quantity and amount
        ' cells are each summed from their own two calls, independently of each other.
        sheet.Range(AMT_Field & "56").Value = Val(GetCGS(Year, Month, Branch, "S00004", "AMT")) + Val(GetCGS(Year, Month, Branch, "S00002", "AMT"))

        '7.当期製品商品高

        '(1)製品たな卸高(期末)
        sheet.Range(WT_Field & "59").Value = GetCGS(Year, Month, Branch, "S00006", "WT")
        ' Rows 59, 62 and 63 take S00006 to S00008 as returned, with no sign change applied here,
        ' so row 63 holds whatever sign GetCGS gives for S00008.
        sheet.Range(AMT_Field & "59").Value = GetCGS(Year, Month, Branch, "S00006", "AMT")

        '(2)商品たな卸高(期末)
        sheet.Range(WT_Field & "62").Value = GetCGS(Year, Month, Branch, "S00007", "WT")
        sheet.Range(AMT_Field & "62").Value = GetCGS(Year, Month, Branch, "S00007", "AMT")

        '(3)副産物・屑売上高(控除)
        sheet.Range(WT_Field & "63").Value = GetCGS(Year, Month, Branch, "S00008", "WT")
        sheet.Range(AMT_Field & "63").Value = GetCGS(Year, Month, Branch, "S00008", "AMT")

        '8.期末製品商品たな卸高

        '(1)製品たな卸高(期末)
        sheet.Range(WT_Field & "65").Value = GetCGS(Year, Month, Branch, "P00002", "WT")
        ' After this pair, only the amount of S00009 is written, to row 67; its quantity cell and
        ' the 8.(2) line receive no write and keep the template's content.
        sheet.Range(AMT_Field & "65").Value = GetCGS(Year, Month, Branch, "P00002", "AMT")

        '(2)商品たな卸高(期末)
        '[FS]には項目なし

        '9.(うちⅢ研究開発費)
        sheet.Range(AMT_Field & "67").Value = GetCGS(Year, Month, Branch, "S00009", "AMT")

    End Sub


#End Region

End Class
