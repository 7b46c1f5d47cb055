' Plays the host program's part: makes the event arguments, calls UserCode and prints what it left in them.
Module Program

    Sub Main(ByVal args As String())
        ' The first argument picks the mode; the remaining arguments are read by position within
        ' each case.
        Select Case args(0)
            Case "connect"
                ' A fourth argument is optional; without it the handler starts from an empty
                ' connection string.
                Dim e As New BeforeConnectOuterDataSourceEventArgs With {.Name = args(1), .ProjectPath = args(2), .ConnectionString = If(args.Length > 3, args(3), "")}
                UserCode.BeforeConnectOuterDataSource(e)
                Console.WriteLine(e.ConnectionString)
            Case "load"
                ' The default query wraps the table name in braces, e.g. "load Cases" gives
                ' "Select * From {Cases}".
                Dim e As New BeforeLoadOuterTableEventArgs With {.DataTableName = args(1), .SelectString = "Select * From {" & args(1) & "}"}
                UserCode.BeforeLoadOuterTable(e)
                Console.WriteLine(e.SelectString)
            Case "upload"
                For Each file In args.Skip(1)
                    Dim e As New FTPUploadEventArgs With {.LocalFile = file}
                    UserCode.BeforeUpload(e)
                    ' Once the handler sets CancelAll, later files are neither passed to the
                    ' handler nor reported.
                    If e.CancelAll Then
                        Console.WriteLine("All uploads cancelled at " & file)
                        Return
                    End If
                    Console.WriteLine("Uploaded " & file)
                Next
        End Select
    End Sub

End Module
