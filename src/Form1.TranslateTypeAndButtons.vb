' Maps .NET column types to ADODB data type codes and handles the form's processing buttons. Each
' process button follows the same pattern: it opens SqlConnection1, switches both the form cursor
' and the Excel application's cursor (exl) to a wait pointer, and runs one processing routine. It
' then shows the elapsed time in LblTime, restores both cursors and shows a completion message.
' Any exception from the routine is shown in a message box, and the Finally block closes the
' connection either way, so each routine runs while SqlConnection1 is open. The ASC button opens
' Form2 and hides this form.
Imports System.Data.SqlClient
Imports Microsoft.Office.Interop


Partial Public Class Form1
#Region "method"
    ''' <summary>
    ''' Matches on the type's full name as a string, so typeof Int32 yields "System.Int32" and
    ''' returns adInteger. Types with no case, such as System.Guid, System.TimeSpan or Byte(), fall
    ''' to Case Else and get adVarChar, the same code as String. A Nothing argument throws when
    ''' UnderlyingSystemType is read.
    ''' </summary>
    Private Function TranslateType(ByVal columnType As System.Type) As ADODB.DataTypeEnum
        Select Case columnType.UnderlyingSystemType.ToString()
            Case "System.Boolean"
                Return ADODB.DataTypeEnum.adBoolean
            Case "System.Byte"
                Return ADODB.DataTypeEnum.adUnsignedTinyInt
            Case "System.Char"
                Return ADODB.DataTypeEnum.adChar
            Case "System.DateTime"
                Return ADODB.DataTypeEnum.adDate
            ' Decimal maps to the currency code rather than to a numeric code that carries
            ' precision and scale.
            Case "System.Decimal"
                Return ADODB.DataTypeEnum.adCurrency
            Case "System.Double"
                Return ADODB.DataTypeEnum.adDouble
            Case "System.Int16"
                Return ADODB.DataTypeEnum.adSmallInt
            Case "System.Int32"
                Return ADODB.DataTypeEnum.adInteger
            Case "System.Int64"
                Return ADODB.DataTypeEnum.adBigInt
            Case "System.SByte"
                Return ADODB.DataTypeEnum.adTinyInt
            Case "System.Single"
                Return ADODB.DataTypeEnum.adSingle
            Case "System.UInt16"
                Return ADODB.DataTypeEnum.adUnsignedSmallInt
            Case "System.UInt32"
                Return ADODB.DataTypeEnum.adUnsignedInt
            Case "System.UInt64"
                Return ADODB.DataTypeEnum.adUnsignedBigInt
            Case "System.String"
                Return ADODB.DataTypeEnum.adVarChar
            ' The fallback returns the same value as the String case, so an unmapped type cannot
            ' be told apart from a string by the result.
            Case Else
                Return ADODB.DataTypeEnum.adVarChar
        End Select
    End Function
#End Region 'method

    ''' <summary>
    ''' Runs ProcessGroupPL; the other process buttons below repeat this same open, time, report and
    ''' close sequence.
    ''' </summary>
    Private Sub BtnProcessGPL_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles BtnProcessGPL.Click
        Try
            ' If Open throws, the wait cursors have not been set yet, but the Catch block resets
            ' them anyway and Finally still calls Close.
            SqlConnection1.Open()
            Me.Cursor = Cursors.WaitCursor
            exl.Cursor = Microsoft.Office.Interop.Excel.XlMousePointer.xlWait

            ' The start time is local clock time, so a clock change during the run skews the
            ' reported duration.
            Dim start As DateTime = DateTime.Now

            ProcessGroupPL()
            ' Each part reads DateTime.Now again, so the three parts come from slightly different
            ' moments. Minutes drops whole hours: a run of 1h 2m 3s shows "2m:3s:...". For 75.25
            ' seconds the label reads "1m:15s:250ms". The "0" format does not pad, so 5 ms appears
            ' as "5ms".
            Me.LblTime.Text = DateTime.Now.Subtract(start).Minutes.ToString("0") + "m:" + DateTime.Now.Subtract(start).Seconds.ToString("0") + "s:" + DateTime.Now.Subtract(start).Milliseconds.ToString("0") + "ms"

            Me.Cursor = Cursors.Default
            exl.Cursor = Microsoft.Office.Interop.Excel.XlMousePointer.xlDefault

            ' The fixed completion message appears only when the routine returns without throwing.
            MsgBox("ดำเนินการเรียบร้อยแล้ว กรุณากดดำเนินการขั้นต่อไป")
        Catch ex As Exception
            ' This handler shows the error before resetting the cursors, so the wait pointers stay
            ' visible while the box is open. The CGS, Inventory and Scrap handlers reset them
            ' first.
            MsgBox(ex.Message)
            Me.Cursor = Cursors.Default
            exl.Cursor = Microsoft.Office.Interop.Excel.XlMousePointer.xlDefault
        Finally
            ' The connection is closed after success and after failure alike, so each click starts
            ' from a closed connection.
            SqlConnection1.Close()
        End Try
    End Sub

    ''' <summary>
    ''' Same sequence as the GPL button, running ProcessGroupBS.
    ''' </summary>
    Private Sub BtnProcessGBS_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles BtnProcessGBS.Click
        Try
            SqlConnection1.Open()
            Me.Cursor = Cursors.WaitCursor
            exl.Cursor = Microsoft.Office.Interop.Excel.XlMousePointer.xlWait

            Dim start As DateTime = DateTime.Now

            ProcessGroupBS()
            Me.LblTime.Text = DateTime.Now.Subtract(start).Minutes.ToString("0") + "m:" + DateTime.Now.Subtract(start).Seconds.ToString("0") + "s:" + DateTime.Now.Subtract(start).Milliseconds.ToString("0") + "ms"

            Me.Cursor = Cursors.Default
            exl.Cursor = Microsoft.Office.Interop.Excel.XlMousePointer.xlDefault

            MsgBox("ดำเนินการเรียบร้อยแล้ว กรุณากดดำเนินการขั้นต่อไป")
        Catch ex As Exception
            MsgBox(ex.Message)
            Me.Cursor = Cursors.Default
            exl.Cursor = Microsoft.Office.Interop.Excel.XlMousePointer.xlDefault
        Finally
            SqlConnection1.Close()
        End Try
    End Sub

    ''' <summary>
    ''' Same sequence, running ProcessGroupTB.
    ''' </summary>
    Private Sub BtnProcessGTB_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles BtnProcessGTB.Click
        Try
            SqlConnection1.Open()
            Me.Cursor = Cursors.WaitCursor
            exl.Cursor = Microsoft.Office.Interop.Excel.XlMousePointer.xlWait

            Dim start As DateTime = DateTime.Now

            ProcessGroupTB()
            Me.LblTime.Text = DateTime.Now.Subtract(start).Minutes.ToString("0") + "m:" + DateTime.Now.Subtract(start).Seconds.ToString("0") + "s:" + DateTime.Now.Subtract(start).Milliseconds.ToString("0") + "ms"

            Me.Cursor = Cursors.Default
            exl.Cursor = Microsoft.Office.Interop.Excel.XlMousePointer.xlDefault

            MsgBox("ดำเนินการเรียบร้อยแล้ว กรุณากดดำเนินการขั้นต่อไป")
        Catch ex As Exception
            MsgBox(ex.Message)
            Me.Cursor = Cursors.Default
            exl.Cursor = Microsoft.Office.Interop.Excel.XlMousePointer.xlDefault
        Finally
            SqlConnection1.Close()
        End Try
    End Sub

    ''' <summary>
    ''' Same sequence, running ProcessPL2.
    ''' </summary>
    Private Sub BtnProcessPL_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles BtnProcessPL.Click
        Try
            SqlConnection1.Open()
            Me.Cursor = Cursors.WaitCursor
            exl.Cursor = Microsoft.Office.Interop.Excel.XlMousePointer.xlWait

            Dim start As DateTime = DateTime.Now

            ProcessPL2()
            Me.LblTime.Text = DateTime.Now.Subtract(start).Minutes.ToString("0") + "m:" + DateTime.Now.Subtract(start).Seconds.ToString("0") + "s:" + DateTime.Now.Subtract(start).Milliseconds.ToString("0") + "ms"

            Me.Cursor = Cursors.Default
            exl.Cursor = Microsoft.Office.Interop.Excel.XlMousePointer.xlDefault

            MsgBox("ดำเนินการเรียบร้อยแล้ว กรุณากดดำเนินการขั้นต่อไป")
        Catch ex As Exception
            MsgBox(ex.Message)
            Me.Cursor = Cursors.Default
            exl.Cursor = Microsoft.Office.Interop.Excel.XlMousePointer.xlDefault
        Finally
            SqlConnection1.Close()
        End Try
    End Sub

    ''' <summary>
    ''' Same sequence, running ProcessCGS2.
    ''' </summary>
    Private Sub BtnProcessCGS_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles BtnProcessCGS.Click
        Try
            SqlConnection1.Open()
            Me.Cursor = Cursors.WaitCursor
            exl.Cursor = Microsoft.Office.Interop.Excel.XlMousePointer.xlWait

            Dim start As DateTime = DateTime.Now

            ProcessCGS2()
            Me.LblTime.Text = DateTime.Now.Subtract(start).Minutes.ToString("0") + "m:" + DateTime.Now.Subtract(start).Seconds.ToString("0") + "s:" + DateTime.Now.Subtract(start).Milliseconds.ToString("0") + "ms"

            Me.Cursor = Cursors.Default
            exl.Cursor = Microsoft.Office.Interop.Excel.XlMousePointer.xlDefault

            MsgBox("ดำเนินการเรียบร้อยแล้ว กรุณากดดำเนินการขั้นต่อไป")
        Catch ex As Exception
            ' Here the cursors are restored before the message box, so the user sees normal
            ' pointers while reading the error.
            Me.Cursor = Cursors.Default
            exl.Cursor = Microsoft.Office.Interop.Excel.XlMousePointer.xlDefault
            MsgBox(ex.Message)
        Finally
            SqlConnection1.Close()
        End Try
    End Sub

    ''' <summary>
    ''' Same sequence, running ProcessInventory, with cursors reset before any error message.
    ''' </summary>
    Private Sub BtnProcessInventory_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles BtnProcessInventory.Click
        Try
            SqlConnection1.Open()
            Me.Cursor = Cursors.WaitCursor
            exl.Cursor = Microsoft.Office.Interop.Excel.XlMousePointer.xlWait

            Dim start As DateTime = DateTime.Now

            ProcessInventory()

            Me.LblTime.Text = DateTime.Now.Subtract(start).Minutes.ToString("0") + "m:" + DateTime.Now.Subtract(start).Seconds.ToString("0") + "s:" + DateTime.Now.Subtract(start).Milliseconds.ToString("0") + "ms"

            Me.Cursor = Cursors.Default
            exl.Cursor = Microsoft.Office.Interop.Excel.XlMousePointer.xlDefault

            MsgBox("ดำเนินการเรียบร้อยแล้ว กรุณากดดำเนินการขั้นต่อไป")
        Catch ex As Exception
            Me.Cursor = Cursors.Default
            exl.Cursor = Microsoft.Office.Interop.Excel.XlMousePointer.xlDefault
            MsgBox(ex.Message)
        Finally
            SqlConnection1.Close()
        End Try
    End Sub
    ''' <summary>
    ''' Same sequence, running ProcessScrap, with cursors reset before any error message.
    ''' </summary>
    Private Sub BtnProcessScrap_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles BtnProcessScrap.Click
        Try
            SqlConnection1.Open()
            Me.Cursor = Cursors.WaitCursor
            exl.Cursor = Microsoft.Office.Interop.Excel.XlMousePointer.xlWait

            Dim start As DateTime = DateTime.Now

            ProcessScrap()

            Me.LblTime.Text = DateTime.Now.Subtract(start).Minutes.ToString("0") + "m:" + DateTime.Now.Subtract(start).Seconds.ToString("0") + "s:" + DateTime.Now.Subtract(start).Milliseconds.ToString("0") + "ms"

            Me.Cursor = Cursors.Default
            exl.Cursor = Microsoft.Office.Interop.Excel.XlMousePointer.xlDefault

            MsgBox("ดำเนินการเรียบร้อยแล้ว กรุณากดดำเนินการขั้นต่อไป")
        Catch ex As Exception
            Me.Cursor = Cursors.Default
            exl.Cursor = Microsoft.Office.Interop.Excel.XlMousePointer.xlDefault
            MsgBox(ex.Message)
        Finally
            SqlConnection1.Close()
        End Try
    End Sub
    ''' <summary>
    ''' Form2 is shown modeless and this form is only hidden, not closed, so this form, its
    ''' connection and its exl reference stay alive while Form2 is open.
    ''' </summary>
    Private Sub BtnASC_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles BtnASC.Click
        Dim FrmTrans As New Form2
        FrmTrans.Show()
        Me.Visible = False
    End Sub

End Class
