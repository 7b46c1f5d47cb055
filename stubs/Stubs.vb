' Stand-in for the host program's types that UserCode is handed; it does not rebuild the host.
Namespace Foxtable

    Public Class BeforeConnectOuterDataSourceEventArgs
        Public Name, ProjectPath, ConnectionString As String
    End Class

    Public Class BeforeLoadOuterTableEventArgs
        Public DataTableName, SelectString As String
    End Class

    Public Class FTPUploadEventArgs
        Public LocalFile As String
        Public CancelAll As Boolean
    End Class

End Namespace
