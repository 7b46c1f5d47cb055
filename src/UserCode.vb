' Handles Foxtable project events: it points two named external data sources at Access database
' files in the project folder, limits which rows of the listed external tables load, and stops FTP
' uploads of large files. Option Compare Text makes every "=" string test below case-insensitive,
' so a source named "Lawyer" still matches "lawyer".
Option Compare Text

Imports Foxtable
Imports Foxtable.Lib

Public Module UserCode

    ''' <summary>
    ''' Each known name maps to a same-named .mdb file opened with the Jet 4.0 OLE DB provider.
    ''' e.ProjectPath is joined directly to the file name, so it must already end with a path
    ''' separator. Any other name leaves ConnectionString as it was.
    ''' </summary>
    Public Sub BeforeConnectOuterDataSource(ByVal e As Foxtable.BeforeConnectOuterDataSourceEventArgs)
        If e.Name = "lawyer" Then
            e.ConnectionString = "Provider=Microsoft.Jet.OLEDB.4.0;Data Source=" + e.ProjectPath + "lawyer.mdb;Persist Security Info=False"
        End If
        If e.Name = "update" Then
            e.ConnectionString = "Provider=Microsoft.Jet.OLEDB.4.0;Data Source=" + e.ProjectPath + "update.mdb;Persist Security Info=False"
        End If
    End Sub

    ''' <summary>
    ''' Every listed table gets the same query, differing only in the table name, which loads just
    ''' the rows whose [_Identify] is Null. Tables not listed keep their default select.
    ''' </summary>
    Public Sub BeforeLoadOuterTable(ByVal e As Foxtable.BeforeLoadOuterTableEventArgs)
        If e.DataTableName = "案件信息" Then
            e.SelectString = "Select * From {案件信息} Where [_Identify] Is Null"
        End If
        If e.DataTableName = "案件进展" Then
            e.SelectString = "Select * From {案件进展} Where [_Identify] Is Null"
        End If
        If e.DataTableName = "案例法规库" Then
            e.SelectString = "Select * From {案例法规库} Where [_Identify] Is Null"
        End If
        If e.DataTableName = "顾问单位" Then
            e.SelectString = "Select * From {顾问单位} Where [_Identify] Is Null"
        End If
        If e.DataTableName = "工作记录" Then
            e.SelectString = "Select * From {工作记录} Where [_Identify] Is Null"
        End If
        If e.DataTableName = "贷款案件" Then
            e.SelectString = "Select * From {贷款案件} Where [_Identify] Is Null"
        End If
        If e.DataTableName = "工作流程模板" Then
            e.SelectString = "Select * From {工作流程模板} Where [_Identify] Is Null"
        End If
        If e.DataTableName = "模板明细" Then
            e.SelectString = "Select * From {模板明细} Where [_Identify] Is Null"
        End If
        If e.DataTableName = "人损赔偿" Then
            e.SelectString = "Select * From {人损赔偿} Where [_Identify] Is Null"
        End If
        If e.DataTableName = "计算参数" Then
            e.SelectString = "Select * From {计算参数} Where [_Identify] Is Null"
        End If
        If e.DataTableName = "被抚养人" Then
            e.SelectString = "Select * From {被抚养人} Where [_Identify] Is Null"
        End If
        If e.DataTableName = "用户" Then
            e.SelectString = "Select * From {用户} Where [_Identify] Is Null"
        End If
        If e.DataTableName = "受理机关" Then
            e.SelectString = "Select * From {受理机关} Where [_Identify] Is Null"
        End If
        If e.DataTableName = "对方当事人" Then
            e.SelectString = "Select * From {对方当事人} Where [_Identify] Is Null"
        End If

    End Sub

    Public Sub BeforeUpload(ByVal e As Foxtable.FTPUploadEventArgs)
        ' FileInfo.Length throws FileNotFoundException if the local file does not exist, so a
        ' missing file fails here before the size check.
        Dim myFile As New IO.FileInfo(e.LocalFile)
        ' Sizes are in bytes, so a file of exactly 512000 bytes still uploads.
        If myFile.Length > 512000L Then
            '如果大于限制大小，则取消所有上传
            e.CancelAll = True
            ' The warning is shown after CancelAll is set, so the user sees it once the batch is
            ' already cancelled.
            MessageBox.Show("只能上传小于512kb的文件!")
        End If
    End Sub

End Module
