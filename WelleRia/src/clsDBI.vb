' Defines the clsDBI contract through which clsDB sends every query, command and schema request,
' plus four workers that each wrap one already-open connection: OLE DB for Access and Excel, and
' ODBC for Excel and Access. The workers are identical apart from the ADO.NET classes they use.
' Their query and command methods catch errors into the object's own LastException and return
' Nothing or False, while their GetSchema overloads let exceptions reach the caller. Each worker
' keeps the connection it is given and closes it in Dispose, after which its oConn is Nothing.
Imports System
Imports System.Data
Imports System.Data.Common
Imports System.Runtime.InteropServices

#If NET3 Then
Imports System.Data.OleDb
Imports System.Data.Sql
Imports System.Data.SqlClient
#Else
Imports System.Data.OleDb
Imports System.Data.OleDb.OleDbParameter
Imports System.Data.SqlClient
#End If
Imports System.Data.Odbc
Imports Microsoft.Win32

''' <summary>
''' Provider-neutral operations on one open connection. Dispose here is a plain member of this
''' interface and closes the wrapped connection.
''' </summary>
Interface clsDBI
    Sub Dispose()

    Function GetTable(ByVal sSQL As String) As DataTable
    ''' <summary>
    ''' RecordsAffected uses -1 to mean the count is not wanted; pass any other value to receive the
    ''' number of rows affected.
    ''' </summary>
    Function ExecSQL(ByVal sSQL As String, Optional ByRef RecordsAffected As Integer = -1) As Boolean
    Function ExecSQLScalar(ByVal sSQL As String) As Object

    Function GetSchema(Optional ByVal schCollectionName As String = Nothing) As DataTable
    Function GetSchema(ByVal schCollectionName As String, ByVal Restrictions As Object) As DataTable

End Interface

''' <summary>
''' Access worker over an OLE DB connection that must already be open; the constructor only stores
''' it.
''' </summary>
Class clsDBIAccess
    Implements clsDBI

    Private oConn As OleDbConnection
    ''' <summary>
    ''' Set only in the catch blocks and never cleared, so a value here may come from an earlier
    ''' call.
    ''' </summary>
    Public LastException As Exception

    Public Sub New(ByVal ooConn As OleDbConnection)
        oConn = ooConn
    End Sub
    ''' <summary>
    ''' Closes and drops the connection. Even when Close throws, the reference is dropped, so a
    ''' second Dispose does nothing.
    ''' </summary>
    Public Sub Dispose() Implements clsDBI.Dispose
        Try
            If (Not oConn Is Nothing) Then
                oConn.Close()
                oConn = Nothing
            End If
        Catch ex As Exception
            LastException = ex
            oConn = Nothing
        End Try
    End Sub
    ''' <summary>
    ''' Fills a new DataSet through an adapter and returns its first table; the adapter leaves the
    ''' already-open connection open. On any failure it returns Nothing and keeps the exception in
    ''' LastException.
    ''' </summary>
    Function GetTable(ByVal sSQL As String) As DataTable Implements clsDBI.GetTable
        Dim dt As DataTable = Nothing

        Try
            Dim dbAdapt As OleDbDataAdapter
            Dim ds As DataSet

            dbAdapt = New OleDbDataAdapter()
            dbAdapt.SelectCommand = New OleDbCommand(sSQL, oConn)
            ds = New DataSet()
            dbAdapt.Fill(ds)

            dt = ds.Tables(0)
        Catch ex As Exception
            LastException = ex
        End Try
        Return dt
    End Function

    ''' <summary>
    ''' Example: passing a variable that holds 0 gets back the affected count, say 4, while the
    ''' default -1 skips the count. The variable is set to 0 before executing, so a failing
    ''' statement leaves it at 0 rather than at the caller's value.
    ''' </summary>
    Function ExecSQL(ByVal sSQL As String, Optional ByRef RecordsAffected As Integer = -1) As Boolean Implements clsDBI.ExecSQL
        Dim b As Boolean = False
        Try
            Dim oCmd As OleDbCommand = New OleDbCommand(sSQL, oConn)
            If (RecordsAffected <> -1) Then
                RecordsAffected = 0
                RecordsAffected = oCmd.ExecuteNonQuery()
            Else
                oCmd.ExecuteNonQuery()
            End If

            b = True

        Catch ex As Exception
            LastException = ex
        End Try
        Return (b)
    End Function

    ''' <summary>
    ''' Returns the first column of the first row. Returns Nothing on error or when no row comes
    ''' back, and a database null comes back as DBNull.
    ''' </summary>
    Function ExecSQLScalar(ByVal sSQL As String) As Object Implements clsDBI.ExecSQLScalar
        Dim o As Object = Nothing
        Try
            Dim oCmd As OleDbCommand = New OleDbCommand(sSQL, oConn)
            o = oCmd.ExecuteScalar()
        Catch ex As Exception
            LastException = ex
        End Try
        Return (o)
    End Function

    ''' <summary>
    ''' Without a name, the connection returns its list of available collections. Errors here are
    ''' not caught and reach clsDB.GetSchema.
    ''' </summary>
    Function GetSchema(Optional ByVal schCollectionName As String = Nothing) As DataTable Implements clsDBI.GetSchema
        Dim dt As DataTable = If(schCollectionName Is Nothing, oConn.GetSchema(), oConn.GetSchema(schCollectionName))
        Return dt
    End Function

    ''' <summary>
    ''' Restrictions arrives as Object and must convert at run time to the String array the
    ''' connection's overload takes.
    ''' </summary>
    Function GetSchema(ByVal schCollectionName As String, ByVal Restrictions As Object) As DataTable Implements clsDBI.GetSchema
        Dim dt As DataTable = oConn.GetSchema(schCollectionName, Restrictions)
        Return dt
    End Function
End Class
''' <summary>
''' Excel worker over an OLE DB connection; its code matches clsDBIAccess, and clsDB picks it when
''' the data source path contains .XLS.
''' </summary>
Class clsDBIExcel
    Implements clsDBI

    Private oConn As OleDbConnection
    Public LastException As Exception

    Public Sub New(ByVal ooConn As OleDbConnection)
        oConn = ooConn
    End Sub
    ''' <summary>
    ''' Close failures are recorded and the reference is still released.
    ''' </summary>
    Public Sub Dispose() Implements clsDBI.Dispose
        Try
            If (Not oConn Is Nothing) Then
                oConn.Close()
                oConn = Nothing
            End If
        Catch ex As Exception
            'Ignoring error
            LastException = ex
            oConn = Nothing
        End Try
    End Sub
    ''' <summary>
    ''' Same adapter path as clsDBIAccess.GetTable: first table of the filled DataSet, or Nothing on
    ''' error.
    ''' </summary>
    Function GetTable(ByVal sSQL As String) As DataTable Implements clsDBI.GetTable
        Dim dt As DataTable = Nothing

        Try
            Dim dbAdapt As OleDbDataAdapter
            Dim ds As DataSet

            dbAdapt = New OleDbDataAdapter()
            dbAdapt.SelectCommand = New OleDbCommand(sSQL, oConn)
            ds = New DataSet()
            dbAdapt.Fill(ds)

            dt = ds.Tables(0)
        Catch ex As Exception
            LastException = ex
        End Try
        Return dt
    End Function

    ''' <summary>
    ''' Same RecordsAffected rule as the interface: reset to 0, then replaced by the provider's
    ''' count.
    ''' </summary>
    Function ExecSQL(ByVal sSQL As String, Optional ByRef RecordsAffected As Integer = -1) As Boolean Implements clsDBI.ExecSQL
        Dim b As Boolean = False
        Try
            Dim oCmd As OleDbCommand = New OleDbCommand(sSQL, oConn)
            If (RecordsAffected <> -1) Then
                RecordsAffected = 0
                RecordsAffected = oCmd.ExecuteNonQuery()
            Else
                oCmd.ExecuteNonQuery()
            End If

            b = True

        Catch ex As Exception
            LastException = ex
        End Try
        Return (b)
    End Function

    Function ExecSQLScalar(ByVal sSQL As String) As Object Implements clsDBI.ExecSQLScalar
        Dim o As Object = Nothing
        Try
            Dim oCmd As OleDbCommand = New OleDbCommand(sSQL, oConn)
            o = oCmd.ExecuteScalar()
        Catch ex As Exception
            LastException = ex
        End Try
        Return (o)
    End Function

    ''' <summary>
    ''' Schema errors are not caught here and propagate to clsDB.
    ''' </summary>
    Function GetSchema(Optional ByVal schCollectionName As String = Nothing) As DataTable Implements clsDBI.GetSchema
        Dim dt As DataTable = If(schCollectionName Is Nothing, oConn.GetSchema(), oConn.GetSchema(schCollectionName))
        Return dt
    End Function

    Function GetSchema(ByVal schCollectionName As String, ByVal Restrictions As Object) As DataTable Implements clsDBI.GetSchema
        Dim dt As DataTable = oConn.GetSchema(schCollectionName, Restrictions)
        Return dt
    End Function

End Class

''' <summary>
''' Excel worker over an ODBC connection, picked by clsDB when the Jet ODBC driver reports a data
''' source other than ACCESS.
''' </summary>
Class clsDBIExcelOdbc
    Implements clsDBI

    Private oConn As System.Data.Odbc.OdbcConnection
    Public LastException As Exception

    Public Sub New(ByVal ooConn As System.Data.Odbc.OdbcConnection)
        oConn = ooConn
    End Sub
    ''' <summary>
    ''' Close failures are recorded and the reference is still released.
    ''' </summary>
    Public Sub Dispose() Implements clsDBI.Dispose
        Try
            If (Not oConn Is Nothing) Then
                oConn.Close()
                oConn = Nothing
            End If
        Catch ex As Exception
            'Ignoring error
            LastException = ex
            oConn = Nothing
        End Try
    End Sub

    ''' <summary>
    ''' Fills a DataSet through an OdbcDataAdapter and returns its first table, or Nothing on error.
    ''' </summary>
    Function GetTable(ByVal sSQL As String) As DataTable Implements clsDBI.GetTable
        Dim dt As DataTable = Nothing

        Try
            Dim dbAdapt As System.Data.Odbc.OdbcDataAdapter
            Dim ds As DataSet

            dbAdapt = New OdbcDataAdapter()
            dbAdapt.SelectCommand = New OdbcCommand(sSQL, oConn)
            ds = New DataSet()
            dbAdapt.Fill(ds)

            dt = ds.Tables(0)
        Catch ex As Exception
            LastException = ex
        End Try
        Return dt
    End Function

    ''' <summary>
    ''' -1 skips the count; any other value is reset to 0, then set from ExecuteNonQuery.
    ''' </summary>
    Function ExecSQL(ByVal sSQL As String, Optional ByRef RecordsAffected As Integer = -1) As Boolean Implements clsDBI.ExecSQL
        Dim b As Boolean = False
        Try
            Dim oCmd As OdbcCommand = New OdbcCommand(sSQL, oConn)
            If (RecordsAffected <> -1) Then
                RecordsAffected = 0
                RecordsAffected = oCmd.ExecuteNonQuery()
            Else
                oCmd.ExecuteNonQuery()
            End If

            b = True

        Catch ex As Exception
            LastException = ex
        End Try
        Return (b)
    End Function

    ''' <summary>
    ''' Returns the first column of the first row, or Nothing on error.
    ''' </summary>
    Function ExecSQLScalar(ByVal sSQL As String) As Object Implements clsDBI.ExecSQLScalar
        Dim o As Object = Nothing
        Try
            Dim oCmd As OdbcCommand = New OdbcCommand(sSQL, oConn)
            o = oCmd.ExecuteScalar()
        Catch ex As Exception
            LastException = ex
        End Try
        Return (o)
    End Function

    ''' <summary>
    ''' Schema calls go straight to the OdbcConnection without a catch.
    ''' </summary>
    Function GetSchema(Optional ByVal schCollectionName As String = Nothing) As DataTable Implements clsDBI.GetSchema
        Dim dt As DataTable = If(schCollectionName Is Nothing, oConn.GetSchema(), oConn.GetSchema(schCollectionName))
        Return dt
    End Function

    Function GetSchema(ByVal schCollectionName As String, ByVal Restrictions As Object) As DataTable Implements clsDBI.GetSchema
        Dim dt As DataTable = oConn.GetSchema(schCollectionName, Restrictions)
        Return dt
    End Function
End Class

''' <summary>
''' Access worker over an ODBC connection, picked by clsDB when the Jet ODBC driver reports ACCESS
''' as its data source.
''' </summary>
Class clsDBIAccessOdbc
    Implements clsDBI

    Private oConn As System.Data.Odbc.OdbcConnection
    Public LastException As Exception

    Public Sub New(ByVal ooConn As System.Data.Odbc.OdbcConnection)
        oConn = ooConn
    End Sub
    ''' <summary>
    ''' Close failures are recorded and the reference is still released.
    ''' </summary>
    Public Sub Dispose() Implements clsDBI.Dispose
        Try
            If (Not oConn Is Nothing) Then
                oConn.Close()
                oConn = Nothing
            End If
        Catch ex As Exception
            'Ignoring error
            LastException = ex
            oConn = Nothing
        End Try
    End Sub

    ''' <summary>
    ''' Fills a DataSet through an OdbcDataAdapter and returns its first table, or Nothing on error.
    ''' </summary>
    Function GetTable(ByVal sSQL As String) As DataTable Implements clsDBI.GetTable
        Dim dt As DataTable = Nothing

        Try
            Dim dbAdapt As System.Data.Odbc.OdbcDataAdapter
            Dim ds As DataSet

            dbAdapt = New OdbcDataAdapter()
            dbAdapt.SelectCommand = New OdbcCommand(sSQL, oConn)
            ds = New DataSet()
            dbAdapt.Fill(ds)

            dt = ds.Tables(0)
        Catch ex As Exception
            LastException = ex
        End Try
        Return dt
    End Function

    ''' <summary>
    ''' -1 skips the count; any other value is reset to 0, then set from ExecuteNonQuery.
    ''' </summary>
    Function ExecSQL(ByVal sSQL As String, Optional ByRef RecordsAffected As Integer = -1) As Boolean Implements clsDBI.ExecSQL
        Dim b As Boolean = False
        Try
            Dim oCmd As OdbcCommand = New OdbcCommand(sSQL, oConn)
            If (RecordsAffected <> -1) Then
                RecordsAffected = 0
                RecordsAffected = oCmd.ExecuteNonQuery()
            Else
                oCmd.ExecuteNonQuery()
            End If

            b = True

        Catch ex As Exception
            LastException = ex
        End Try
        Return (b)
    End Function

    ''' <summary>
    ''' Returns the first column of the first row, or Nothing on error.
    ''' </summary>
    Function ExecSQLScalar(ByVal sSQL As String) As Object Implements clsDBI.ExecSQLScalar
        Dim o As Object = Nothing
        Try
            Dim oCmd As OdbcCommand = New OdbcCommand(sSQL, oConn)
            o = oCmd.ExecuteScalar()
        Catch ex As Exception
            LastException = ex
        End Try
        Return (o)
    End Function

    Function GetSchema(Optional ByVal schCollectionName As String = Nothing) As DataTable Implements clsDBI.GetSchema
        Dim dt As DataTable = If(schCollectionName Is Nothing, oConn.GetSchema(), oConn.GetSchema(schCollectionName))
        Return dt
    End Function

    ''' <summary>
    ''' Restrictions must convert at run time to a String array; errors propagate to clsDB.
    ''' </summary>
    Function GetSchema(ByVal schCollectionName As String, ByVal Restrictions As Object) As DataTable Implements clsDBI.GetSchema
        Dim dt As DataTable = oConn.GetSchema(schCollectionName, Restrictions)
        Return dt
    End Function
End Class
