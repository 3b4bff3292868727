' Wraps one database connection behind a single object. Open picks ODBC or OLE DB from the
' connection string, works out the engine, and hands the open connection to a provider-specific
' clsDBI worker; every later query, command and schema call goes through that worker. Right after
' connecting, Open caches each table name and type in one-based arrays. GetTables later filters
' that cache through FilterTable, using switches it stores on the instance. ExecSQL, GetTable,
' GetSchema, GetColumnNames and GetTables return False or Nothing until Open has succeeded, and
' errors they catch are left in LastException.
Imports System
Imports System.Data
Imports System.Data.Common

#If NET3 Then
Imports System.Data.OleDb
Imports System.Data.Sql
Imports System.Data.SqlClient
#Else
Imports System.Data.OleDb
Imports System.Data.SqlClient
#End If
Imports Microsoft.Win32

Friend Class clsDB

    ''' <summary>
    ''' The numeric values match the literals the open routines assign to dbmsType, e.g. 3 for MySQL
    ''' or MariaDB over ODBC and 1 for every Excel path.
    ''' </summary>
    Enum clsDBTypes
        Access = 0
        Excel = 1
        SQL = 2
        MySQL = 3
        ORA = 4
        DB2 = 5
    End Enum

    ''' <summary>
    ''' Worker chosen in Open; it holds the live connection and is the only route for queries and
    ''' schema reads.
    ''' </summary>
    Private oDBI As clsDBI
    ''' <summary>
    ''' Same connection the worker holds, typed as Object so it can be an OdbcConnection or an
    ''' OleDbConnection; Dispose only drops this reference, and the closing happens through oDBI.
    ''' </summary>
    Public oConn As Object
    ''' <summary>
    ''' Set from the open routine's result and checked by every query method before it reaches oDBI.
    ''' </summary>
    Public bOpen As Boolean = False
    Private conStr As String = ""

    Public Database As String = ""
    Public DatabaseDriver As String = ""
    Public DataSource As String = ""
    
    ''' <summary>
    ''' Holds one of the clsDBTypes values as a plain Integer.
    ''' </summary>
    Public dbmsType As Integer
    Public dbmsName As String = ""
    ''' <summary>
    ''' First row of the provider's DataSourceInformation collection, kept after a successful Open.
    ''' </summary>
    Private schDataSourceInformationRow As DataRow

    ''' <summary>
    ''' GetTables sets these switches and the filter fields below on each call, and FilterTable
    ''' reads them, so a FilterTable result depends on the latest GetTables arguments.
    ''' </summary>
    Private bShowSystemTables As Boolean
    Private bShowViews As Boolean
    Private bShowTables As Boolean

    Private bFilterTableNames As Boolean
    Private bFilterContains As Boolean
    Private FilterText As String

    ''' <summary>
    ''' One-based parallel arrays filled by Open: Tables(i) and TableTypes(i) describe the same
    ''' schema row, and index 0 stays empty.
    ''' </summary>
    Private Tables() As String
    Private TableTypes() As String

    ''' <summary>
    ''' Count of cached tables; valid indices in Tables and TableTypes run from 1 to nTables.
    ''' </summary>
    Private nTables As Integer

    ''' <summary>
    ''' Most operations clear this first, so it describes only the latest call.
    ''' </summary>
    Public LastException As Exception

    ''' <summary>
    ''' Connects with the given string, replacing any current connection. Returns True only when the
    ''' connection is open and the table cache has been built.
    ''' </summary>
    Public Function Open(ByVal connectionString As String) As Boolean
        Dim b As Boolean = False

        If (bOpen) Then
            Call Dispose()
        End If

        conStr = connectionString

        ' An empty string returns False; if a live connection was disposed just above, bOpen is
        ' already false here.
        If (conStr = "") Then
            Return b
        End If

        ' A connection string that names MSDASQL after its first character takes the ODBC route;
        ' any other string is opened through OLE DB.
        If (conStr.ToUpper.IndexOf("MSDASQL") > 0) Then
            bOpen = OpenOdbcDBType()
        Else
            bOpen = OpenOleDbDBType()
        End If
        
        b = bOpen

        If (bOpen) Then
            ' The driver's product name goes into DatabaseDriver, and the whole row is kept in
            ' schDataSourceInformationRow.
            Dim schDS As DataTable = oDBI.GetSchema("DataSourceInformation")
            If Not (schDS Is Nothing) Then
                Me.schDataSourceInformationRow = schDS.Rows(0)
                DatabaseDriver = schDataSourceInformationRow.Item("DataSourceProductName")
            End If

            Dim dt As DataTable
            Dim dr As DataRow

            ' MySQL: the tables of the connection's own database only (MariaDB's driver lists every
            ' database the user can see without it).
            dt = Me.GetSchema("Tables", New String() {If(dbmsType = clsDBTypes.MySQL, Database, Nothing), Nothing, Nothing})

            ' Example: three schema rows give nTables = 3 and arrays of length 4, with indices 1
            ' to 3 filled.
            Me.nTables = dt.Rows.Count
            ReDim Tables(nTables)
            ReDim TableTypes(nTables)

            ' Starts at 1 to keep the one-based layout that GetTables loops over.
            Dim i As Integer = 1

            For Each dr In dt.Rows()
                Tables(i) = dr.Item("TABLE_NAME")
                TableTypes(i) = dr.Item("TABLE_TYPE")
                i = i + 1
            Next
        End If
        Return b
    End Function

    ''' <summary>
    ''' Opens conStr through ODBC, fills Database and DataSource, and picks the worker class from
    ''' the driver name the connection reports.
    ''' </summary>
    Private Function OpenOdbcDBType() As Boolean
        Dim b As Boolean = False

        LastException = Nothing

        Try
            Dim oOdbcConnection As System.Data.Odbc.OdbcConnection
            oOdbcConnection = New System.Data.Odbc.OdbcConnection(conStr)
            oOdbcConnection.Open()
            oConn = oOdbcConnection

            Database = oOdbcConnection.Database
            DataSource = oOdbcConnection.DataSource

            ' Driver names containing MYODBC or MAODBC are handled the same way, as type 3.
            If (oOdbcConnection.Driver.ToUpper.Contains("MYODBC") Or oOdbcConnection.Driver.ToUpper.Contains("MAODBC")) Then 'MySQL, MariaDB
                Me.dbmsType = 3
                dbmsName = "MySQL"

                oDBI = New clsDBIMySQLOdbc(oOdbcConnection)

            ElseIf (oOdbcConnection.Driver.ToUpper.Contains("ODBCJT")) Then 'Access
                ' Under the Jet ODBC driver, a DataSource of exactly ACCESS selects Access (type
                ' 0); any other value is taken as Excel (type 1).
                If (oOdbcConnection.DataSource = "ACCESS") Then
                    Me.dbmsType = 0
                    dbmsName = "ODBC Access"

                    oDBI = New clsDBIAccessOdbc(oOdbcConnection)
                Else
                    Me.dbmsType = 1
                    dbmsName = "ODBC Excel"

                    oDBI = New clsDBIExcelOdbc(oOdbcConnection)
                End If
            Else
                ' Any driver not matched above is treated as SQL Server (type 2).
                Me.dbmsType = 2
                dbmsName = "SQL Server"

                oDBI = New clsDBISQLServerOdbc(oOdbcConnection)
            End If
            b = True

        Catch ex As Exception
            ' A failure to open or classify leaves b False and keeps the exception in
            ' LastException for the caller of Open.
            DebugPrint("OpenOdbcDBType Error: " + ex.Message)
            LastException = ex
        End Try
        Return b
    End Function

    ''' <summary>
    ''' Opens conStr through OLE DB and chooses the worker from the provider named in the connection
    ''' string.
    ''' </summary>
    Private Function OpenOleDbDBType() As Boolean
        Dim b As Boolean = False

        LastException = Nothing

        Try
            Dim oOleDbConnection As System.Data.OleDb.OleDbConnection
            oOleDbConnection = New System.Data.OleDb.OleDbConnection(conStr)
            oOleDbConnection.Open()
            oConn = oOleDbConnection

            Database = oOleDbConnection.Database
            DataSource = oOleDbConnection.DataSource

            If (conStr.ToUpper.Contains("SQLOLEDB")) Then
                Me.dbmsType = 2 'SQL
                dbmsName = "SQL Server"

                oDBI = New clsDBISQLServer(oOleDbConnection)

            ElseIf (conStr.ToUpper.Contains("MICROSOFT.JET.OLEDB")) Then
                ' Jet and ACE follow the same rule. A data source path containing .XLS, which also
                ' matches .xlsx and .xlsm, is Excel; anything else is Access.
                If (oOleDbConnection.DataSource.ToUpper.Contains(".XLS")) Then
                    Me.dbmsType = 1
                    dbmsName = "Jet Excel"

                    oDBI = New clsDBIExcel(oOleDbConnection)
                Else
                    Me.dbmsType = 0
                    dbmsName = "Jet Access"

                    oDBI = New clsDBIAccess(oOleDbConnection)
                End If

            ElseIf (conStr.ToUpper.Contains("MICROSOFT.ACE.OLEDB")) Then
                If (oOleDbConnection.DataSource.ToUpper.Contains(".XLS")) Then
                    Me.dbmsType = 1
                    dbmsName = "Ace Excel"

                    oDBI = New clsDBIExcel(oOleDbConnection)
                Else
                    Me.dbmsType = 0
                    dbmsName = "Ace Access"

                    oDBI = New clsDBIAccess(oOleDbConnection)
                End If

            Else
                ' An unrecognised provider closes the connection it just opened and returns False
                ' with LastException still Nothing, which tells it apart from a connection error.
                oOleDbConnection.Close()
                oConn = Nothing
                Return b
            End If
            b = True

        Catch ex As Exception
            DebugPrint("OpenOleDbDBType Error: " + ex.Message)
            LastException = ex
        End Try
        Return b
    End Function

    ''' <summary>
    ''' Releases the worker, which closes the connection, and marks the instance closed. Fields such
    ''' as Database, dbmsName and the table cache keep their last values until a later successful
    ''' Open rebuilds them.
    ''' </summary>
    Public Sub Dispose()
        LastException = Nothing

        Try
            If (Not oDBI Is Nothing) Then
                Call oDBI.Dispose()
                oDBI = Nothing
            End If

            oConn = Nothing
            bOpen = False

        Catch ex As Exception
            LastException = ex
        End Try
    End Sub

    ''' <summary>
    ''' Runs a statement that returns no rows through the worker. Returns False when no connection
    ''' is open or when the worker reports failure. No row count is requested, so the worker's
    ''' RecordsAffected stays at its -1 default.
    ''' </summary>
    Public Function ExecSQL(ByVal sSQL As String) As Boolean
        Dim b As Boolean = False

        LastException = Nothing
        If Not (bOpen) Then
            Return b
        End If

        If (oDBI Is Nothing) Then
            Return b
        End If

        ' The Access, Excel and ODBC workers in clsDBI.vb catch their own errors into their own
        ' LastException. With them, this LastException stays Nothing on failure and only the
        ' Boolean shows it.
        Try
            b = oDBI.ExecSQL(sSQL)
        Catch ex As Exception
            LastException = ex
        End Try

        Return b
    End Function

    ''' <summary>
    ''' Returns the first result table of a query, or Nothing when no connection is open or the
    ''' worker returns nothing.
    ''' </summary>
    Public Function GetTable(ByVal sSQL As String) As DataTable
        Dim dt As DataTable = Nothing

        LastException = Nothing
        If Not (bOpen) Then
            Return dt
        End If

        If (oDBI Is Nothing) Then
            Return dt
        End If

        Try
            dt = oDBI.GetTable(sSQL)
        Catch ex As Exception
            LastException = ex
        End Try

        Return dt
    End Function

    ''' <summary>
    ''' Without a name the worker is called with Nothing. The shown workers let schema errors
    ''' through, so they are caught here and surface as Nothing plus LastException.
    ''' </summary>
    Public Function GetSchema(Optional ByVal schCollectionName As String = Nothing) As DataTable
        Dim dt As DataTable = Nothing

        LastException = Nothing
        If Not (bOpen) Then
            Return dt
        End If

        If (oDBI Is Nothing) Then
            Return dt
        End If

        Try
            dt = oDBI.GetSchema(schCollectionName)
        Catch ex As Exception
            LastException = ex
        End Try

        Return dt
    End Function

    ''' <summary>
    ''' Restrictions is passed on unchanged. Open and GetColumnNames pass String arrays whose slots
    ''' follow the order the provider defines for that collection.
    ''' </summary>
    Public Function GetSchema(ByVal schCollectionName As String, ByVal Restrictions As Object) As DataTable
        Dim dt As DataTable = Nothing

        LastException = Nothing
        If Not (bOpen) Then
            Return dt
        End If

        If (oDBI Is Nothing) Then
            Return dt
        End If

        Try
            dt = oDBI.GetSchema(schCollectionName, Restrictions)
        Catch ex As Exception
            LastException = ex
        End Try

        Return dt
    End Function


    ''' <summary>
    ''' Lists the names of system-wide ODBC data sources from the value names under
    ''' HKEY_LOCAL_MACHINE, and needs no open connection. When the key is missing or unreadable, the
    ''' error is swallowed and Nothing is returned.
    ''' </summary>
    Public Function GetOdbcSystemDSNs() As String()
        Dim akeyNames() As String = Nothing
        Try
            Dim key As RegistryKey
            key = Registry.LocalMachine.OpenSubKey("software\odbc\odbc.ini\odbc data sources")
            akeyNames = key.GetValueNames()
            key.Close()
        Catch ex As Exception

        End Try
        Return akeyNames
    End Function

    ''' <summary>
    ''' Same as GetOdbcSystemDSNs, but for the current user's data sources under HKEY_CURRENT_USER.
    ''' </summary>
    Public Function GetOdbcUserDSNs() As String()
        Dim akeyNames() As String = Nothing
        Try
            Dim key As RegistryKey
            key = Registry.CurrentUser.OpenSubKey("software\odbc\odbc.ini\odbc data sources")
            akeyNames = key.GetValueNames()
            key.Close()
        Catch ex As Exception

        End Try
        Return akeyNames
    End Function
    ''' <summary>
    ''' Returns the column names of one table as a one-based array with index 0 empty. Returns
    ''' Nothing when no connection is open or the schema read fails.
    ''' </summary>
    Public Function GetColumnNames(ByVal TableName As String) As String()
        Dim c As Integer
        Dim nFields As Integer

        Dim fNames() As String = Nothing
        Dim fName() As String

        ' Restrictions are positional, with the table name in the third slot.
        fName = New String() {Nothing, Nothing, TableName, ""}

        Dim t As DataTable
        Dim r As DataRow

        t = Me.GetSchema("Columns", fName)
        If (t Is Nothing) Then
            Return fNames
        End If

        nFields = t.Rows.Count
        ' Example: a table with columns Id and Name, in that schema row order, gives fNames of
        ' length 3 with fNames(1) = Id and fNames(2) = Name.
        ReDim fNames(nFields)

        c = 1

        For Each r In t.Rows
            fNames(c) = r.Item("COLUMN_NAME")
            c = c + 1
        Next

        Return fNames
    End Function

    ''' <summary>
    ''' Returns the cached table names that pass FilterTable under the given switches, as a
    ''' one-based array sized to the matches. Returns Nothing when no connection is open, when Open
    ''' cached no tables, or when nothing matches.
    ''' </summary>
    Public Function GetTables(Optional ByVal bTables As Boolean = True, Optional ByVal bSystemTables As Boolean = False, Optional ByVal bViews As Boolean = False, Optional ByVal bFilter As Boolean = False, Optional ByVal bContains As Boolean = False, Optional ByVal fText As String = "") As String()
        Dim t() As String = Nothing

        If Not (bOpen) Then
            Return t
        End If

        If (nTables = 0) Then
            Return t
        End If

        ' Stored on the instance because FilterTable reads these fields rather than taking
        ' parameters.
        Me.bShowTables = bTables
        Me.bShowSystemTables = bSystemTables
        Me.bShowViews = bViews

        Me.bFilterTableNames = bFilter
        Me.bFilterContains = bContains
        Me.FilterText = fText

        Dim a() As String
        Dim c As Integer = 0
        Dim i As Integer

        ' The first pass only counts matches so the result array can be sized exactly; the second
        ' pass applies the same test to fill it.
        For i = 1 To nTables
            If (FilterTable(Me.Tables(i), Me.TableTypes(i))) Then
                c = c + 1
            End If
        Next

        If (c = 0) Then
            Return t
        End If

        ReDim a(c)
        c = 0

        For i = 1 To nTables
            If (FilterTable(Me.Tables(i), Me.TableTypes(i))) Then
                c = c + 1
                a(c) = Me.Tables(i)
            End If
        Next

        Return a
    End Function

    ''' <summary>
    ''' Decides whether one cached entry is shown, rejecting it at the first rule it fails. Types
    ''' are compared case-insensitively, except for the literal ACCESS TABLE.
    ''' </summary>
    Private Function FilterTable(ByVal tblName As String, ByVal tblType As String) As Boolean
        Dim b As Boolean = False

        If Not (Me.bShowSystemTables) Then
            ' Example: type SYSTEM TABLE is dropped here unless system tables were requested;
            ' ACCESS TABLE is treated as a system type as well.
            If (tblType.ToUpper.IndexOf("SYSTEM") >= 0) Then
                Return b
            End If
            If (tblType = "ACCESS TABLE") Then
                Return b
            End If
        End If

        If (Me.bShowViews = False) Then
            If (tblType.ToUpper.IndexOf("VIEW") >= 0) Then
                Return b
            End If
        End If

        If (Me.bShowTables = False) Then
            ' The SYSTEM check stops this switch from hiding system tables, so SYSTEM TABLE
            ' survives when bShowTables is False but bShowSystemTables is True.
            If (tblType.ToUpper.IndexOf("TABLE") >= 0 And tblType.ToUpper.IndexOf("SYSTEM") < 0) Then
                Return b
            End If
        End If

        If (Me.bFilterTableNames = True) Then
            ' Contains mode is a case-insensitive substring test. Otherwise FilterText is a Like
            ' pattern with both sides lowercased, e.g. Cust* matches CUSTOMERS.
            If (Me.bFilterContains = True) Then
                If (tblName.ToLower.Contains(Me.FilterText.ToLower) = False) Then
                    Return b
                End If
            Else
                If Not (tblName.ToLower Like Me.FilterText.ToLower) Then
                    Return b
                End If
            End If
        End If

        Return True
    End Function
End Class
