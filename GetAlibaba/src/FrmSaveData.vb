''' <summary>
''' A form that exports the columns the user ticks from a supplied DataGridView to a tab-separated
''' text file or an Excel workbook. The file is written on a background thread. Load lists every
''' column header as a checked item. Button1 picks the path and, through IFTxt, the format. Button2
''' (via SaveGoa) captures the ticked headers in TitleStr and starts SaveGo's thread. The worker
''' reports progress, failure or completion through AddItem, which is marshalled back to the UI
''' thread.
''' </summary>
Public Class FrmSaveData
    ''' <summary>
    ''' Must be given its grid before the form loads, because Load reads its column headers.
    ''' </summary>
    Public MyDataGridView As DataGridView = New DataGridView
    Dim TitleStr As String, SaveFilePath As String, IFTxt As Boolean
    Private t As System.Threading.Thread

    ''' <summary>
    ''' Str is either "完成" (done, Str2 is the path), "出错" (failed, Str2 is the message) or a row
    ''' index with Str2 as the last index.
    ''' </summary>
    Private Sub AddItem(ByVal Str$, ByVal Str2$)
        On Error Resume Next
        ' Worker threads land here and re-run the call on the UI thread with the same arguments,
        ' waiting until it finishes.
        If SavePath.InvokeRequired Then
            Dim d As New AddItemCallback(AddressOf AddItem)
            Me.Invoke(d, New Object() {Str, Str2})
            Return
        End If
        If Str = "完成" Then
            Me.Close()
            If MessageBox.Show("成功导出!点确定查看导出文件。", "提示", MessageBoxButtons.OKCancel, MessageBoxIcon.Information) = Windows.Forms.DialogResult.OK Then
                ' Opens the exported file with whatever program the system associates with it.
                Process.Start(Str2)
            End If
        ElseIf Str = "出错" Then
            ' A failed export says why in Str2, and the buttons are enabled again for another try.
            MessageBox.Show(Str2, "提示", MessageBoxButtons.OK, MessageBoxIcon.Error)
            Button2.Enabled = True
            Button1.Enabled = True
        Else
            ' Row 1 of last index 3 gives 1/3 rounded to 0.3333, times 100, so "33.33%"; the last
            ' row always reaches 100.
            Dim Progress$ = Math.Round(CInt(Str) / CInt(Str2), 4) * 100
            Tspb.Value = Progress
            Txtbar2.Text = Progress & "%"
        End If

    End Sub
    Public Delegate Sub AddItemCallback(ByVal Str$, ByVal Str2$)
    Private Sub FrmSaveData_Load(sender As Object, e As EventArgs) Handles Me.Load
        LoadTitle()
    End Sub

    ''' <summary>
    ''' Every header becomes a checked item, so by default the export includes all columns.
    ''' </summary>
    Private Sub LoadTitle()
        ListView1.Items.Clear()
        For i = 0 To MyDataGridView.ColumnCount - 1
            Dim Title$ = MyDataGridView.Columns(i).HeaderText
            ListView1.Items.Add(Title)
        Next
        For i = 0 To ListView1.Items.Count - 1
            ListView1.Items(i).Checked = True
        Next
    End Sub

    ''' <summary>
    ''' IFTxt is set only here, from SaveToTxt at browse time. A path typed without browsing leaves
    ''' IFTxt at its last value, which is False (Excel) if never set.
    ''' </summary>
    Private Sub Button1_Click(sender As Object, e As EventArgs) Handles Button1.Click
        Dim LocalFileName$ = ""
        Using SaveFileDialog1 As New SaveFileDialog

            With SaveFileDialog1
                .Title = "数据导出..."
                .FileName = "默认名称"
                If SaveToTxt.Checked Then
                    .DefaultExt = "txt"
                    .Filter = "文本文件(*.txt)|*.txt"
                    IFTxt = True
                Else
                    .DefaultExt = "xls"
                    .Filter = "Excle Files(*.xls)|*.xls"
                    IFTxt = False
                End If
                If .ShowDialog = Windows.Forms.DialogResult.OK Then
                    LocalFileName = .FileName
                End If
            End With
        End Using
        ' A cancelled dialog leaves the path empty, which SaveGoa then refuses.
        SavePath.Text = LocalFileName
    End Sub

    Private Sub Button2_Click(sender As Object, e As EventArgs) Handles Button2.Click
        SaveGoa()
    End Sub
    Private Sub SaveGoa()
        On Error Resume Next
        SaveFilePath = SavePath.Text
        If SaveFilePath = "" Then
            MessageBox.Show("请选择保存路径！", "提示", MessageBoxButtons.OK, MessageBoxIcon.Error)
            Exit Sub
        End If
        ' The export stops unless both flags are true.
        If Not SoftRegTrue Or Not DalvaBexTrue Then
            MessageBox.Show("未注册，不能导出！", "提示", MessageBoxButtons.OK, MessageBoxIcon.Error)
            Exit Sub
        End If
        ' Each checked header stands between tabs, so a column is matched by its whole header.
        TitleStr = ""
        ' With ticked headers "A" and "B", TitleStr becomes tab A tab tab B tab.
        For i = 0 To ListView1.Items.Count - 1
            If ListView1.Items(i).Checked Then
                TitleStr &= vbTab & ListView1.Items(i).Text & vbTab
            End If
        Next
        ' Both buttons stay disabled until the form closes on completion, or a failure enables them.
        Button2.Enabled = False
        Button1.Enabled = False
        SaveGo()

    End Sub
    ''' <summary>
    ''' The format decides which writer runs; TitleStr and SaveFilePath are already set for it to
    ''' read.
    ''' </summary>
    Private Sub SaveGo()
        If IFTxt Then
            t = New System.Threading.Thread(AddressOf SaveToTxtStart)
        Else
            t = New System.Threading.Thread(AddressOf ToExcel)
        End If
        t.Name = "SaveToStart"
        ' A background thread does not keep the application alive if the form's process ends.
        t.IsBackground = True
        t.Start()
    End Sub

    Private Sub SaveToTxtStart()
        On Error Resume Next
        If MyDataGridView.RowCount < 1 Then
            AddItem("出错", "没有可导出的数据！")
            Exit Sub
        End If
        If Not SoftRegTrue Or Not DalvaBexTrue Then
            MessageBox.Show("未注册，不能导出！", "提示", MessageBoxButtons.OK, MessageBoxIcon.Error)
            Exit Sub
        End If
        ' The template beside the executable is copied to the target path before the text is
        ' written.
        FileCopy(Application.StartupPath & "\Mode.txt", SaveFilePath)
        '取标题
        Dim DataStr$, Q%, I%, itmName$, StrValue$
        Dim StrTitle$ = ""
        For C = 0 To MyDataGridView.ColumnCount - 1
            itmName = MyDataGridView.Columns(C).HeaderText
            ' A column is exported when its whole header text is one of those in TitleStr.
            If InStr(TitleStr, vbTab & itmName & vbTab) > 0 Then
                If StrTitle <> "" Then
                    StrTitle &= vbTab & itmName
                Else
                    StrTitle = itmName
                End If
            End If
        Next
        ' Q is the last row index, the denominator AddItem uses for progress.
        Q = MyDataGridView.Rows.Count - 1
        For i = 0 To MyDataGridView.Rows.Count - 1
            ' Nothing until the first selected column, so an empty first value still gets its tab.
            DataStr = Nothing
            For C = 0 To MyDataGridView.Columns.Count - 1
                itmName = MyDataGridView.Columns(C).HeaderText
                If InStr(TitleStr, vbTab & itmName & vbTab) > 0 Then
                    ' An empty cell holds Nothing, which is exported as empty.
                    StrValue = Convert.ToString(MyDataGridView.Rows(i).Cells(C).Value)
                    If StrValue = "无" Then StrValue = ""
                    If DataStr IsNot Nothing Then
                        DataStr &= vbTab & StrValue
                    Else
                        DataStr = StrValue
                    End If
                End If
            Next C
            ' Each row goes on its own line under the header line, all built in memory and written
            ' once.
            StrTitle &= vbNewLine & DataStr
            AddItem(i, Q)
        Next
        Dim Cls As New SumGetCls
        ' A False result from TextWrite is reported as a write failure.
        If Cls.TextWrite(StrTitle, SaveFilePath, 0) = False Then
            AddItem("出错", "导出失败！不能写入文件：" & SaveFilePath)
            Exit Sub
        End If
        AddItem("完成", SaveFilePath)
    End Sub
    Private Sub ToExcel()
        On Error Resume Next
        If Not SoftRegTrue Or Not DalvaBexTrue Then
            MessageBox.Show("未注册，不能导出！", "提示", MessageBoxButtons.OK, MessageBoxIcon.Error)
            Exit Sub
        End If
        ' The Excel template is copied to the target path and then opened and filled in place.
        FileCopy(Application.StartupPath & "\Mode.xls", SaveFilePath)
        Dim XJ As Integer
        Dim ExcelApp As Excel.Application = CType(CreateObject("Excel.Application"), Excel.Application)
        Dim ExcelBook As Excel.Workbook = ExcelApp.Workbooks.Open(SaveFilePath)
        Dim ExcelSheet As Excel.Worksheet = CType(ExcelBook.Worksheets.Item(1), Excel.Worksheet)
        ' Err still holds a failure of the template copy or of opening the workbook.
        If Err.Number <> 0 Then
            AddItem("出错", "导出失败！" & Err.Description)
            Exit Sub
        End If
        ExcelApp.Visible = False
        ExcelSheet.Activate()

        Dim itmName$, strValue$
        '取标题 
        For C = 0 To MyDataGridView.ColumnCount - 1
            itmName = MyDataGridView.Columns(C).HeaderText
            If InStr(TitleStr, vbTab & itmName & vbTab) > 0 Then
                XJ += 1
                ExcelSheet.Cells(1, XJ) = itmName
            End If
        Next
        XJ = 0
        ' The loop stops one row short of the grid's row count, so the grid's last row is not
        ' exported here.
        Dim EndRow As Integer = MyDataGridView.Rows.Count - 2
        For i = 0 To EndRow
            For C = 0 To MyDataGridView.Columns.Count - 1
                itmName = MyDataGridView.Columns(C).HeaderText
                strValue = Convert.ToString(MyDataGridView.Rows(i).Cells(C).Value)
                If strValue = "无" Then strValue = ""
                If InStr(TitleStr, vbTab & itmName & vbTab) > 0 Then
                    XJ += 1
                    ' Data starts at sheet row 2, below the headers; XJ restarts at 0 for each
                    ' row.
                    ExcelSheet.Cells(i + 2, XJ) = strValue
                End If
            Next
            XJ = 0
            AddItem(i, EndRow)
        Next
        ExcelBook.Save()
        ' AddItem clears Err, so Err here tells only of the save.
        If Err.Number <> 0 Then
            AddItem("出错", "导出失败！" & Err.Description)
            Exit Sub
        End If
        ' The workbooks are closed only after a successful save; the objects are then dropped
        ' before completion is reported.
        ExcelApp.Workbooks.Close()

        ExcelApp = Nothing
        ExcelBook = Nothing
        ExcelSheet = Nothing
        AddItem("完成", SaveFilePath)
    End Sub
    Private Sub SavetoE()
        Dim objApp As New Excel.ApplicationClass()
        Dim objBook As Excel.Workbook
        objBook = objApp.Workbooks.Add()
        Dim objSheet As Excel.Worksheet = objBook.Worksheets.Add
        objApp.Visible = True
        objSheet.Cells.CopyFromRecordset(MyDataGridView)
        objBook.SaveAs(SaveFilePath)

    End Sub

End Class
