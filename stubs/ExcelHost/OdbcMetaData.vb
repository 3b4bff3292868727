' The ODBC provider's schema collections for Mono: Mono's System.Data has the ODBC provider but not its
' metadata file, so OdbcConnection.GetSchema fails there ("Value cannot be null. Parameter name:
' xmlStream"). OdbcMetaData.xml, embedded under the name the provider asks for, gives the collections
' that the add-in reads (MetaDataCollections, DataSourceInformation, Tables, Views, Columns); the
' provider fills them from the driver as on Windows.
Module OdbcMetaData

    Private Const ResourceName As String = "System.Data.Odbc.OdbcMetaData.xml"

    ''' <summary>
    ''' Lets this assembly answer the provider's request for its metadata file, once a process.
    ''' </summary>
    Public Sub Supply()
        Static done As Boolean
        If done Then Return
        done = True
        AddHandler AppDomain.CurrentDomain.ResourceResolve,
            Function(sender As Object, e As ResolveEventArgs) If(e.Name = ResourceName, GetType(OdbcMetaData).Assembly, Nothing)
    End Sub

End Module
