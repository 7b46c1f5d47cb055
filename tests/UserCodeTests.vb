''' <summary>
''' Calls each UserCode handler directly with event arguments and checks that only the listed names
''' have their values rewritten. The upload test runs a timer that closes every open form and counts
''' each one, so a message window from BeforeUpload cannot block the test.
''' </summary>
Public Class UserCodeTests

    <Fact>
    Sub ConnectsLawyerAndUpdateInAnyCaseAndKeepsOthers()
        Dim e As New BeforeConnectOuterDataSourceEventArgs With {.Name = "LAWYER", .ProjectPath = "/p/", .ConnectionString = "x"}
        UserCode.BeforeConnectOuterDataSource(e)
        ' "LAWYER" becomes "lawyer.mdb" appended to ProjectPath, so the name is lowercased.
        Assert.Equal("Provider=Microsoft.Jet.OLEDB.4.0;Data Source=/p/lawyer.mdb;Persist Security Info=False", e.ConnectionString)
        e.Name = "update"
        UserCode.BeforeConnectOuterDataSource(e)
        Assert.Contains("=/p/update.mdb;", e.ConnectionString)
        e.Name = "other"
        ' Resetting to "x" means an unchanged value proves the handler ignored this name.
        e.ConnectionString = "x"
        UserCode.BeforeConnectOuterDataSource(e)
        Assert.Equal("x", e.ConnectionString)
    End Sub

    <Fact>
    Sub LoadsListedTablesEmptyAndKeepsOthers()
        Dim e As New BeforeLoadOuterTableEventArgs With {.DataTableName = "对方当事人", .SelectString = "x"}
        UserCode.BeforeLoadOuterTable(e)
        Assert.Equal("Select * From {对方当事人} Where [_Identify] Is Null", e.SelectString)
        e.DataTableName = "other"
        e.SelectString = "x"
        UserCode.BeforeLoadOuterTable(e)
        Assert.Equal("x", e.SelectString)
    End Sub

    <Fact>
    Sub CancelsAllUploadsOver512000BytesWithMessage()
        Dim file = IO.Path.GetTempFileName(), shown = 0
        ' Byte(511999) makes 512000 bytes, because the bound is inclusive, so exactly 512000 is
        ' not cancelled.
        IO.File.WriteAllBytes(file, New Byte(511999) {})
        Dim e As New FTPUploadEventArgs With {.LocalFile = file}
        ' Ticks run on the message loop, which a modal message window keeps pumping.
        Dim timer As New Timer With {.Interval = 300, .Enabled = True}
        AddHandler timer.Tick, Sub()
                                   For Each form In Application.OpenForms.Cast(Of Form).ToList()
                                       shown += 1
                                       form.Close()
                                   Next
                               End Sub
        UserCode.BeforeUpload(e)
        Assert.False(e.CancelAll)
        ' Byte(512000) makes 512001 bytes, one over the limit.
        IO.File.WriteAllBytes(file, New Byte(512000) {})
        UserCode.BeforeUpload(e)
        timer.Dispose()
        IO.File.Delete(file)
        Assert.True(e.CancelAll)
        Assert.True(shown > 0)
    End Sub

End Class
