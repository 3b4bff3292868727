' Wraps a caller-supplied OdbcConnection behind clsDBI for a MySQL server and records failures in
' LastException rather than throwing; the GetSchema overloads are the exception and let errors
' propagate. GetTable first passes its SQL through TranslateSQL, which rewrites SQL Server-style
' syntax into MySQL syntax. ExecSQL and ExecSQLScalar send their text unchanged. Dispose closes
' the connection it was given and drops the reference.
Imports System.Data.Odbc

Friend Class clsDBIMySQLOdbc
    Implements clsDBI
    Private oConn As OdbcConnection
    ''' <summary>
    ''' Set by the last failing call. Successful calls leave it unchanged, except ExecSQLScalar,
    ''' which clears it first.
    ''' </summary>
    Public LastException As System.Exception

    Public Sub New(ByVal ooConn As OdbcConnection)
        oConn = ooConn
    End Sub

    ''' <summary>
    ''' The reference is cleared even when Close throws, so a second Dispose does nothing.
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
    ''' Returns the first table of a freshly filled DataSet, or Nothing on any failure, including a
    ''' statement that yields no result set.
    ''' </summary>
    Public Function GetTable(ByVal sSQL As String) As System.Data.DataTable Implements clsDBI.GetTable
        Dim dt As DataTable = Nothing

        Try
            Dim da As New OdbcDataAdapter
            da.SelectCommand = New OdbcCommand(TranslateSQL(sSQL), oConn)
            Dim ds As New DataSet
            da.Fill(ds)
            dt = ds.Tables(0)
        Catch ex As System.Exception
            LastException = ex
        End Try

        Return dt
    End Function


    ''' <summary>
    ''' A RecordsAffected of -1 discards the row count, and any other starting value asks for it. It
    ''' is zeroed first so a failed execute reports 0.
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
            ' A Nothing result means either no row or a failure, and clearing this first lets the
            ' caller tell the two apart.
            LastException = Nothing
            Dim cmd As New OdbcCommand(sSQL, oConn)
            Result = cmd.ExecuteScalar
        Catch ex As System.Exception
            LastException = ex
        End Try

        Return Result
    End Function

    ''' <summary>
    ''' No Try here, so errors reach the caller and LastException is untouched.
    ''' </summary>
    Public Function GetSchema(Optional ByVal schCollectionName As String = Nothing) As DataTable Implements clsDBI.GetSchema
        Dim dt As DataTable = If(schCollectionName Is Nothing, oConn.GetSchema(), oConn.GetSchema(schCollectionName))
        Return dt
    End Function


    Public Function GetSchema(ByVal schCollectionName As String, ByVal Restrictions As Object) As DataTable Implements clsDBI.GetSchema
        Dim dt As DataTable = oConn.GetSchema(schCollectionName, Restrictions)
        Return dt
    End Function

    Private Function TranslateSQL(ByVal sSQL As String) As String
        Dim sResult As String
        Dim sSQLNew As String = Replace(sSQL, vbCrLf, "<crlf> ")
        sSQLNew = Replace(sSQLNew, "[", "`")
        sSQLNew = Replace(sSQLNew, "]", "`")

        Dim Ptr1, nPtr1, nPtr2 As Integer
        Dim sP1, sP2, sP3, sP4 As String

        '-------------------------------------------------------------
        'Mapping TOP
        '-------------------------------------------------------------
        Ptr1 = InStr(1, sSQLNew, " top ", CompareMethod.Text)
        ' Only the first ' top ' is handled, and the following word is moved to the end as LIMIT.
        ' For example, 'select top 10 * from t' gives Ptr1 = 7, nPtr1 = 14 and sP2 = '10', which
        ' yields 'select * from t LIMIT 10'. Nothing changes if no space follows the count.
        If Ptr1 > 0 Then
            sP1 = Mid(sSQLNew, 1, Ptr1 - 1)
            nPtr1 = InStr(Ptr1 + 5, sSQLNew, " ", CompareMethod.Text)
            If nPtr1 > Ptr1 Then
                sP2 = Mid(sSQLNew, Ptr1 + 5, nPtr1 - Ptr1 - 5)
                sP3 = Mid(sSQLNew, nPtr1 + 1)
                sSQLNew = sP1 & " " & sP3 & " LIMIT " & sP2
            End If
        End If

        '-------------------------------------------------------------
        'Mapping Select Into
        '-------------------------------------------------------------
        Ptr1 = InStr(1, sSQLNew, "select ", CompareMethod.Text)
        ' For example, 'select a into t2 from t1' splits into sP1 = 'select a', sP2 = 't2' and sP3
        ' = ' from t1', which gives 'Create Table t2 select a  from t1'.
        If Ptr1 > 0 Then
            nPtr1 = InStr(Ptr1, sSQLNew, " into ", CompareMethod.Text)
            If nPtr1 > 0 Then
                nPtr2 = InStr(nPtr1, sSQLNew, " from ", CompareMethod.Text)
                If nPtr2 > 0 Then
                    sP1 = Mid(sSQLNew, 1, nPtr1 - 1)
                    sP2 = Mid(sSQLNew, nPtr1 + 6, nPtr2 - nPtr1 - 6)
                    sP3 = Mid(sSQLNew, nPtr2)
                    sSQLNew = "Create Table " & sP2 & " " & sP1 & " " & sP3
                End If
            End If
        End If

        '-------------------------------------------------------------
        'jwVal
        '-------------------------------------------------------------
        Do
            ' Each pass swaps the first ' jwVal(' and its next ')' for '0+' plus the enclosed
            ' text, so 'select jwVal(a) from t' becomes 'select  0+a from t'.
            Ptr1 = InStr(1, sSQLNew, " jwVal(", CompareMethod.Text)
            If Ptr1 > 0 Then
                nPtr1 = InStr(Ptr1, sSQLNew, ")", CompareMethod.Text)

                If nPtr1 > 0 Then
                    sP1 = Mid(sSQLNew, 1, Ptr1 - 1)
                    sP2 = "0+" & Mid(sSQLNew, Ptr1 + 7, nPtr1 - Ptr1 - 7)
                    sP3 = Mid(sSQLNew, nPtr1 + 1)
                    sSQLNew = sP1 & " " & sP2 & sP3
                Else
                    Exit Do
                End If
            Else
                Exit Do
            End If
        Loop

        ' nStart skips past the inserted 'TRIM(TRAILING ' ' FROM ' so its own 'TRIM(' is not
        ' matched again, which would loop forever. The first match preceded by a character above a
        ' space ends the pass.
        Dim nStart As Integer = 1
        Do
            Ptr1 = InStr(nStart, sSQLNew, "Trim(", CompareMethod.Text)
            If Ptr1 > 0 Then
                '-------------------------------------------------------------
                'Trim
                '-------------------------------------------------------------
                If Ptr1 > 1 Then
                    ' Asc reads only the first character, so this tests the character just before
                    ' the match.
                    sP4 = Mid(sSQLNew, Ptr1 - 1)
                Else
                    sP4 = " "
                End If

                If Asc(sP4) <= 32 Then
                    sP1 = Mid(sSQLNew, 1, Ptr1 - 1)
                    sP2 = "TRIM(TRAILING ' ' FROM "
                    sP3 = Mid(sSQLNew, Ptr1 + 5)
                    sSQLNew = sP1 & sP2 & sP3
                    nStart = Ptr1 + Len(sP2)
                Else
                    Exit Do
                End If

            Else
                Exit Do
            End If
        Loop


        ' This pass has to follow the Trim pass, because the space-preceded 'TRIM(' it inserts
        ' would otherwise be rewritten again.
        Do
            Ptr1 = InStr(1, sSQLNew, "LTrim(", CompareMethod.Text)
            If Ptr1 > 0 Then
                '-------------------------------------------------------------
                'Trim
                '-------------------------------------------------------------
                If Ptr1 > 1 Then
                    sP4 = Mid(sSQLNew, Ptr1 - 1)
                Else
                    sP4 = " "
                End If

                If Asc(sP4) <= 32 Then
                    sP1 = Mid(sSQLNew, 1, Ptr1 - 1)
                    sP2 = "TRIM(LEADING ' ' FROM "
                    sP3 = Mid(sSQLNew, Ptr1 + 6)
                    sSQLNew = sP1 & sP2 & sP3
                Else
                    Exit Do
                End If

            Else
                Exit Do
            End If
        Loop

        '-------------------------------------------------------------
        'Alter Column
        '-------------------------------------------------------------
        sSQLNew = Replace(sSQLNew, " ALTER COLUMN ", " MODIFY COLUMN ")
        sSQLNew = Replace(sSQLNew, " Alter Column ", " MODIFY COLUMN ")
        sSQLNew = Replace(sSQLNew, " alter column ", " MODIFY COLUMN ")

        '-------------------------------------------------------------
        'Case ToUpper
        '-------------------------------------------------------------
        sSQLNew = Replace(sSQLNew, "UCASE(", "UPPER(")
        sSQLNew = Replace(sSQLNew, "UCase(", "UPPER(")
        sSQLNew = Replace(sSQLNew, "ucase(", "UPPER(")
        sSQLNew = Replace(sSQLNew, "LCASE(", "LOWER(")
        sSQLNew = Replace(sSQLNew, "LCase(", "LOWER(")
        sSQLNew = Replace(sSQLNew, "lcase(", "LOWER(")

        sSQLNew = Replace(sSQLNew, "<crlf> ", vbCrLf)
        sResult = sSQLNew

        Return sResult
    End Function


End Class
