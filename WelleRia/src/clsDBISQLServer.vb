' Implements clsDBI over a caller-supplied OleDbConnection and passes every statement to the
' server exactly as written. Dispose, GetTable, ExecSQL and ExecSQLScalar catch failures and store
' them in LastException. The two GetSchema overloads let exceptions reach the caller.
Imports System.Data.OleDb

Friend Class clsDBISQLServer
    Implements clsDBI
    Private oConn As OleDbConnection
    ''' <summary>
    ''' Set by the last failing call and left unchanged by successful ones, except ExecSQLScalar,
    ''' which clears it before executing.
    ''' </summary>
    Public LastException As System.Exception

    Public Sub New(ByVal ooConn As OleDbConnection)
        oConn = ooConn
    End Sub

    ''' <summary>
    ''' oConn is cleared even if Close throws, so a repeated Dispose does nothing.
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
    ''' Returns Nothing when the fill fails or the statement yields no table.
    ''' </summary>
    Public Function GetTable(ByVal sSQL As String) As System.Data.DataTable Implements clsDBI.GetTable
        Dim dt As DataTable = Nothing

        Try
            Dim da As New OleDbDataAdapter
            da.SelectCommand = New OleDbCommand(sSQL, oConn)
            Dim ds As New DataSet
            da.Fill(ds)
            dt = ds.Tables(0)
        Catch ex As System.Exception
            LastException = ex
        End Try

        Return dt
    End Function

    ''' <summary>
    ''' Pass anything other than -1 in RecordsAffected to receive the row count. It is zeroed before
    ''' executing, so a failure leaves 0.
    ''' </summary>
    Public Function ExecSQL(ByVal sSQL As String, Optional ByRef RecordsAffected As Integer = -1) As Boolean Implements clsDBI.ExecSQL
        Dim Result As Boolean = False

        Try
            Dim cmd As New OleDbCommand(sSQL, oConn)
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
            Dim cmd As New OleDbCommand(sSQL, oConn)
            ' Cleared before executing so that, after a Nothing result, a Nothing LastException
            ' means no row rather than an error.
            LastException = Nothing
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
