' Implements clsDBI over a caller-supplied OdbcConnection to SQL Server, sending SQL untranslated,
' unlike GetTable in the MySQL ODBC class. Dispose, GetTable, ExecSQL and ExecSQLScalar catch
' failures into LastException. GetSchema lets errors propagate.
Imports System.Data.Odbc

Friend Class clsDBISQLServerOdbc
    Implements clsDBI
    Private oConn As OdbcConnection
    ''' <summary>
    ''' Only failing calls write this, apart from ExecSQLScalar, which resets it at the start.
    ''' </summary>
    Public LastException As System.Exception

    Public Sub New(ByVal ooConn As OdbcConnection)
        oConn = ooConn
    End Sub

    ''' <summary>
    ''' Clearing oConn in both branches keeps a later Dispose from touching the connection again.
    ''' </summary>
    Public Sub Dispose() Implements clsDBI.Dispose
        Try
            If Not (oConn Is Nothing) Then
                oConn.Close()
                oConn = Nothing
            End If
        Catch ex As System.Exception
            LastException = ex
            oConn = Nothing
        End Try
    End Sub

    ''' <summary>
    ''' The first table of the filled DataSet is returned, and Nothing is returned when the fill or
    ''' the table lookup fails.
    ''' </summary>
    Public Function GetTable(ByVal sSQL As String) As System.Data.DataTable Implements clsDBI.GetTable
        Dim dt As DataTable = Nothing

        Try
            Dim da As New OdbcDataAdapter
            da.SelectCommand = New OdbcCommand(sSQL, oConn)
            Dim ds As New DataSet
            da.Fill(ds)
            dt = ds.Tables(0)
        Catch ex As System.Exception
            LastException = ex
        End Try

        Return dt
    End Function

    ''' <summary>
    ''' Leaving RecordsAffected at its default of -1 skips the count. Any other value is reset to 0,
    ''' then overwritten with the count from ExecuteNonQuery.
    ''' </summary>
    Public Function ExecSQL(ByVal sSQL As String, Optional ByRef RecordsAffected As Integer = -1) As Boolean Implements clsDBI.ExecSQL
        Dim Result As Boolean = False

        Try
            Dim cmd As New OdbcCommand(sSQL, oConn)
            If Not RecordsAffected = -1 Then
                RecordsAffected = 0
                RecordsAffected = cmd.ExecuteNonQuery()
            Else
                cmd.ExecuteNonQuery()
            End If
            Result = True
        Catch ex As System.Exception
            LastException = ex
        End Try

        Return Result
    End Function

    Public Function ExecSQLScalar(ByVal sSQL As String) As Object Implements clsDBI.ExecSQLScalar
        Dim Result As Object = Nothing

        Try
            ' Reset first because ExecuteScalar can legitimately return Nothing, so only this
            ' field reveals a failure.
            LastException = Nothing
            Dim cmd As New OdbcCommand(sSQL, oConn)
            Result = cmd.ExecuteScalar
        Catch ex As System.Exception
            LastException = ex
        End Try

        Return Result
    End Function


    Public Function GetSchema(Optional ByVal schCollectionName As String = Nothing) As DataTable Implements clsDBI.GetSchema
        Dim dt As DataTable = If(schCollectionName Is Nothing, oConn.GetSchema(), oConn.GetSchema(schCollectionName))
        Return dt
    End Function


    Public Function GetSchema(ByVal schCollectionName As String, ByVal Restrictions As Object) As DataTable Implements clsDBI.GetSchema
        Dim dt As DataTable = oConn.GetSchema(schCollectionName, Restrictions)
        Return dt
    End Function

End Class
