Imports System.Text
Imports System.Globalization
Imports System.Security.Cryptography
Imports System.IO
Imports System.Windows.Forms

''' <summary>
'''This module contains global functions that work with numbers, dates, arrays and strings.
''' </summary>
''' <remarks>
'''This module contains global functions that work with numbers, dates, arrays and strings.
'''</remarks>
Module modConversionUtils
    Private key As Byte()
    Private IV As Byte()
    Private Const EncryptionKey As String = "CHANGEME"


    ''' <summary>
    '''Decrypts the string passed
    ''' </summary>
    ''' <param name="stringToDecrypt"></param>
    ''' <returns></returns>
    ''' <remarks>
    '''Decrypts the string passed
    ''' </remarks>
    Public Function jwDecrypt(ByVal stringToDecrypt As [String]) As [String]
        Try
            Dim inputByteArray As Byte() = New Byte(stringToDecrypt.Length) {}
            key = System.Text.Encoding.UTF8.GetBytes(Strings.Left(EncryptionKey, 8))
            Dim des As New DESCryptoServiceProvider()
            inputByteArray = Convert.FromBase64String(stringToDecrypt)
            Dim ms As New MemoryStream()
            Dim cs As New CryptoStream(ms, des.CreateDecryptor(key, IV), CryptoStreamMode.Write)
            cs.Write(inputByteArray, 0, inputByteArray.Length)
            cs.FlushFinalBlock()
            Dim encoding As System.Text.Encoding = System.Text.Encoding.UTF8
            Return encoding.GetString(ms.ToArray())
        Catch ex As Exception
        End Try
        Return ""
    End Function

    ''' <summary>
    '''Encrypts the string passed
    ''' </summary>
    ''' <param name="stringToEncrypt"></param>
    ''' <returns></returns>
    ''' <remarks>
    '''Encrypts the string passed
    ''' </remarks>
    Public Function jwEncrypt(ByVal stringToEncrypt As [String]) As [String]
        Try
            key = System.Text.Encoding.UTF8.GetBytes(Strings.Left(EncryptionKey, 8))
            Dim des As New DESCryptoServiceProvider()
            Dim inputByteArray As Byte() = Encoding.UTF8.GetBytes(stringToEncrypt)
            Dim ms As New MemoryStream()
            Dim cs As New CryptoStream(ms, des.CreateEncryptor(key, IV), CryptoStreamMode.Write)
            cs.Write(inputByteArray, 0, inputByteArray.Length)
            cs.FlushFinalBlock()
            Return Convert.ToBase64String(ms.ToArray())
        Catch ex As Exception
        End Try
        Return ""
    End Function

    ''' <summary>
    '''Sums (as numbers) the digits contained in the string.
    ''' </summary>
    ''' <param name="word">The string containing the digits.</param>
    ''' <returns>The sum of the digits</returns>
    ''' <remarks>
    '''This function sums the digits in the string. For example, 12ab34cd returns 10. This is useful for 
    '''sorting a number of pictures containing numbers 1, 2, ... or similar.
    '''</remarks>
    Public Function SumDigits(ByVal word As String) As Integer
        Dim i, n As Integer
        Dim c As String
        SumDigits = 0
        n = word.Length
        For i = 1 To n
            c = Mid(word, i, 1)
            If IsNumericCharacter(c) Then SumDigits = SumDigits + Val(c)
        Next
    End Function

    ''' <summary>
    ''' Converts a number to bool. Numbers other than zero are converted to True.
    ''' </summary>
    ''' <param name="n">Number to convert.</param>
    ''' <returns>Bool value as follows: n = 0, return False; otherwise return True.</returns>
    ''' <remarks>Numbers other than zero are converted to True.</remarks>
    Public Function Number2Bool(ByVal n As Integer) As Boolean
        If n = 0 Then
            Return False
        Else
            Return True
        End If
    End Function

    ''' <summary>
    ''' Converts a bool to a zero/one number 
    ''' </summary>
    ''' <param name="b">The bool true or false.</param>
    ''' <returns>1 if b is True, Otherwise return 0.</returns>
    ''' <remarks>
    ''' These numbers are often needed to when sending data to a database or interacting with other code.
    ''' For the reverse conversion, see <see cref="Number2Bool">Number2Bool</see>.
    ''' </remarks>
    Public Function Bool2Number(ByVal b As Boolean) As Integer
        If b = True Then
            Return 1
        Else
            Return 0
        End If
    End Function

    ''' <summary>
    ''' Converts a bool to a zero/one number 
    ''' </summary>
    ''' <param name="b">The bool true or false.</param>
    ''' <returns>1 if b is True, Otherwise return 0.</returns>
    ''' <remarks>
    '''  Use this function if zero/one is more meaningful than True/False.
    ''' </remarks>
    Public Function Bool201(ByVal b As Boolean) As Integer
        If b = True Then
            Return 1
        Else
            Return 0
        End If
    End Function

    ''' <summary>
    '''Counts the decimal places of a number.
    ''' </summary>
    ''' <param name="v">The number to test.</param>
    ''' <returns>The number of characters after the decimal point; 0 if the number has no decimal point.</returns>
    ''' <remarks>
    ''' The function is useful, for example, in adjusting the format of a number. Typically, if there are no
    ''' non-zero decimal places, the number is displayed as an integer with no decimals.
    ''' </remarks>
    Public Function CountDecimals(ByVal v As Double) As Integer
        Dim s As String
        CountDecimals = 0
        s = Format(v, "")
        Dim p1 As Integer = InStr(1, s, ".", CompareMethod.Text)
        If p1 <= 0 Then Return 0
        Dim p2 As Integer = Len(s)
        Return p2 - p1
    End Function


    ''' <summary>
    '''This procedure replaces empty cells with an explicit null string. The null string prevents 
    '''Excel from placing numeric data to the left of text data when sorting. Blank cells are assumed to be null, and no null 
    '''string is placed in any cell that does not contain data.
    ''' </summary>
    ''' <param name="cells">The cell array to be tested and modified. In each NULL cell (empty cell) a null string will replace the NULL.</param>
    ''' <param name="nRows">The number of rows in the cell array.</param>
    ''' <param name="nCols">The number of columns in the cell array.</param>
    ''' <remarks>
    ''' This procedure is used in conjunction with the <see cref="xlAdjustVariantDates">xlAdjustVariantDates</see> and 
    '''<see cref="jwVarType">jwVarType</see> procedures when transferring data from an Excel workbook to a database. See the 
    '''example documented in <see cref="jwVarType">jwVarType</see>   and in <see cref="xlAdjustVariantDates">xlAdjustVariantDates</see>, which illustrates all of the details.
    '''</remarks>
    Public Sub ReplaceEmptyCells(ByVal cells As Object, ByVal nRows As Integer, ByVal nCols As Integer)
        Dim i, j As Integer
        For i = 1 To nRows
            For j = 1 To nCols
                If cells(i, j) Is Nothing Then cells(i, j) = "' "
            Next
        Next
    End Sub
    ''' <summary>
    '''This procedure returns a string predicting the contents of a specific cell and its associated value.
    ''' </summary>
    ''' <param name="sVar">The name of the variable to be tested.</param>
    ''' <returns>The function returns one of three strings: "Number", "Date", or "Text".</returns>
    ''' <remarks>
    ''' The function is a single cell version of <see cref="xlAdjustVariantDates">xlAdjustVariantDates</see> procedure. It looks 
    ''' at the datum in a single cell and predicts whether the datum represents a number, a date or a text string. 
    '''This should be thought of as a "best guess" procedure.
    ''' </remarks>
    Public Function jwVarType(ByVal sVar As String) As String
        Dim v As Double
        On Error Resume Next
        v = sVar
        If Err.Number = 0 Then
            jwVarType = "Number"
            Exit Function
        End If
        If InStr(1, sVar, "/", CompareMethod.Text) Then
            jwVarType = "Date"
            Exit Function
        End If
        jwVarType = "Text"
    End Function

    ''' <summary>
    '''If no selection has been made on a <see cref="InputGroup">InputGroup</see>, this function
    '''puts the string "@@@" in the element at position (1) in the returned array.
    ''' </summary>
    ''' <param name="lst">The name of the list to be converted.</param>
    ''' <returns>Returns an array of values from the checklist.</returns>
    ''' <remarks>This procedure is used to pass a list created by an <see cref="InputGroup">InputGroup</see> to, for 
    '''example, a <see cref="FilterBank">FilterBank</see>
    ''' In cases where the <see cref="InputGroup">InputGroup</see> is not being used to filter a collection,
    ''' it is important to distinguish a blank from the situation where nothing has been selected from the checked 
    '''list and when all values in the checklist are selected. (By definition, nothing happens on a <see cref="FilterBank">FilterBank</see>
    ''' when nothing is selected in any of the checklists tied to that bank).
    ''' </remarks>
    Public Function CheckedListBoxToArray(ByVal lst As CheckedListBox)
        Dim nOnItems As Integer
        Dim cArray As Object
        Dim i As Integer
        If lst.CheckedItems.Count = 0 Then
            cArray = New Object(1) {}
            cArray(1) = "@@@"
            CheckedListBoxToArray = cArray
        Else
            cArray = New Object(lst.CheckedItems.Count) {}
            nOnItems = 0
            For i = 1 To lst.Items.Count
                If lst.GetItemChecked(i - 1) Then
                    nOnItems = nOnItems + 1
                    cArray(nOnItems) = lst.Items.Item(i - 1).ToString
                End If
            Next
            Return cArray
        End If
    End Function

    ''' <summary>
    '''This procedure ascertains if each cell in the array contains a date and if so reformats the value to an
    '''Excel serial formatted date.
    ''' </summary>
    ''' <param name="cells">The cell array to be tested and modified.</param>
    ''' <param name="nRows">The number of rows in the cell array.</param>
    ''' <param name="nCols">The number of columns in the cell array.</param>
    ''' <remarks>
    '''This function tidies up serial dates before they are sent to a data base, using either the
    '''Jet OLE or the ACE OLE provider. The returned value is written to the cell.  The numbers in the cell are represented as
    '''five or six digit integers, e.g.41254 or 41254.231.
    ''' </remarks>
    Public Sub xlAdjustVariantDates(ByRef cells As Object, ByVal nRows As Integer, ByVal nCols As Integer)
        ' This procedure ascertains if each cell in the array contains a date and if so reformats the value Excels serial formatted date.

        On Error Resume Next
        Dim i, j As Integer
        Dim jwDate As Date
        For i = 1 To nRows
            For j = 1 To nCols
                If TypeName(cells(i, j)) = "Date" Then
                    jwDate = cells(i, j)
                    cells(i, j) = jwDate.ToOADate
                End If
            Next
        Next
    End Sub
    ''' <summary>
    '''Encloses a string within quotes.
    ''' </summary>
    ''' <param name="txt">The string to be enclosed.</param>
    ''' <param name="qChars">If qChars has two characters, the first string is used as the leading and the second string 
    ''' used as the trailing quote. If qChars has one character, it is used both as the leading and trailing quote.</param>
    ''' <returns>The string enclosed in quotes.</returns>
    ''' <remarks>
    '''This function is used to enclose a string within quotes.
    ''' </remarks>
    Public Function EncloseQuote(ByVal txt As String, ByVal qChars As String) As String
        If qChars.Length = 0 Then
            Return txt
        ElseIf qChars.Length = 1 Then
            Return qChars & txt & qChars
        Else
            Return qChars(0) & txt & qChars(1)
        End If
    End Function

    ''' <summary>
    '''Detects whether or not a string is numeric.
    ''' </summary>
    ''' <param name="txt">The string to be checked.</param>
    ''' <returns>True if the string passed to the function contains only numeric characters, false otherwise.</returns>
    ''' <remarks>
    '''This function detects whether a string passed to it is numeric. The function is more versatile than 
    '''the VisualBasic IsNumeric function, which recognizes various non-numeric expressions as being numeric, eg. “1e5”.
    ''' </remarks>
    Public Function jwIsNumeric(ByVal txt As String) As Boolean
        Dim i As Integer
        Dim c As String
        jwIsNumeric = True
        For i = 1 To Len(txt)
            c = Mid(txt, i, 1)
            If c >= "0" AndAlso c <= "9" Then
            ElseIf c = "+" Then
            ElseIf c = "-" Then
            ElseIf c = "." Then
            Else
                jwIsNumeric = False
                Exit Function
            End If
        Next
    End Function

    ''' <summary>
    '''Converts a string to a number (cf CDbl function).
    ''' </summary>
    ''' <param name="txt">The string to be converted.</param>
    ''' <returns>The number represented by the string. If the string is nonnumeric, the function returns -1.</returns>
    ''' <remarks>
    '''The jwCDbl function improves on the VisualBasic CDbl function in several ways. It accepts
    '''numbers formatted with commas and negative numbers enclosed in brackets (referred to as Accountant Formatting).
    '''(jwCDbl does not return an error value. On error, it returns -1. Although numbers can be negative, the function is less suited
    '''to work with negative numbers, which cannot be told apart from a nonnumeric string.)
    ''' </remarks>
    Public Function jwCDbl(ByVal txt As String) As Double
        If txt = "" Then
            jwCDbl = 0
            Exit Function
        End If
        Dim s As String = Replace(txt, " ", "")
        s = Replace(s, ",", "")
        s = Replace(s, ")", "")
        s = Replace(s, "(", "-")
        On Error Resume Next
        Err.Clear()
        jwCDbl = s
        If Err.Number Then jwCDbl = -1
    End Function

    ''' <summary>
    '''Creates a string using the Soundex algorithm.
    ''' </summary>
    ''' <param name="WordString">The string that is to be converted. Non-alphabetic characters are removed; alphabetic characters are converted to upper case.</param>
    ''' <param name="LengthOption">The length of the Soundex string that is generated. LengthOption is a number between 4 and 10. If LengthOption or CensusOption are invalid a length of 4 or CensusOption length is assumed.</param>
    ''' <param name="CensusOption">If CensusOption > 0, then LengthOption = computed value and H or W at the start of the string are preserved as-is. W and H at the start of the string are preserved in the computed soundex string to aid in selecting proper census matches. The indicator character is separated from the soundex result by a hyphen (-). If CensusOption = 1, then numbers returned will not exceed the binary 32K boundary and a trailing period (.) is required. If CensusOption < 0, then LengthOption = computed value and no special processing of first characters is used. This establishes behavior for soundex algorithms prior to 1880.</param>
    ''' <returns>The Soundex generated representation of the string passed into the Function.</returns>
    ''' <remarks>
    '''<b>Summary of Soundex Rules</b>
    '''<list type="bullet">
    '''<item>Convert the string to upper case. Remove all punctuation.</item>
    '''<item>If LengthOption or CensusOption < 1 perform the following step. Translate all initial characters as follows: DG to _G; GH to _H; KN to _N; GN to _N; MB to M_; PH to F_; TCH to _CH. If first and second characters are not also P_S to S, P_F to F or H_ to _.</item>
    '''<item>Delete the following characters: A, E, I, O, U, Y, and H.</item>
    '''<item>Delete the following characters: W, H.</item>
    '''<item>If LengthOption or CensusOption < 1 perform the following step. Translate all initial characters as follows: _W to -W ; _H to -H ; . to - (originally written as overscore characters).</item>
    '''<item>Convert the following consonants to 1: B, P, F, V.</item>
    '''<item>Convert the following consonants to 2: C, S, G, J, K, Q, X, Z.</item>
    '''<item>Convert the following consonants to 3: D, T.</item>
    '''<item>Convert the following consonant to 4: L.</item>
    '''<item>Convert the following consonants to 5: M, N.</item>
    '''<item>Convert the following consonant to 6: R.</item>
    '''<item>"_" Delete leading 0 characters (originally an underscore.).</item>
    '''<item>If CensusOption = 1, then use characters "." and "-" instead of "_" or "-" throughout this process.</item>
    '''<item>Remove all adjacent identical characters from the remaining string, leaving the 1 instance of the repeated character.</item>
    '''<item>"_" Delete leading 0 characters (originally an underscore.).</item>
    '''<item>If the string length is smaller than LengthOption characters, then append "0" characters until the length is LengthOption.</item>
    '''<item>If the string length is larger than LengthOption, then truncate the string to LengthOption characters.</item>
    ''' </list>
    '''<b>Optional arguments</b>
    ''' <list type="bullet">
    ''' <item>LengthOption is an optional argument. If omitted length is assumed to be 6. If LengthOption > 10, then LengthOption = 10. If LengthOption < 4, then LengthOption = 4. The length of the Soundex string that is generated is 4-10 characters plus optional prefix characters (W or H for CensusOption). If LengthOption is not a number, then LengthOption = 4.</item>
    ''' <item>CensusOption is an optional argument. If CensusOption > 0, then LengthOption = computed value and H or W at the start of the string are preserved as-is. W and H at the start of the string are preserved in the computed soundex string to aid in selecting proper census matches. The indicator character is separated from the soundex result by a hyphen (-). If CensusOption = 1, then numbers returned will not exceed the binary 32K boundary and a trailing period (.) is required. If CensusOption < 0, then LengthOption = computed value and no special processing of first characters is used. This establishes behavior for soundex algorithms prior to 1880.</item>
    ''' </list>
    ''' <b>About the Soundex Algorithm</b>
    '''<para></para>
    '''<para>The soundex algorithm was patented in 1918 and so is in the public domain. See the U.S. National Archives and Records Administration website for a well-written survey of the evolutionary changes in the algorithm at http://www.archives.gov/research/census/soundex.html</para>
    '''<para>At the crudest level, the algorithm consists of abbreviating numbers with a leading letter or semicolon, for example semicolon:.123 (0:31-63). The same algorithm is applied to all search terms; terms that result in the same abbreviation will match. The advantage, of course, is the speeding up of search times.</para>
    '''<para>Thus, for example, soundex matches surnames regardless of variations in pronounciation, eg. Moor and More would match. This "sounds like" aspect of soundex is really important only to those people working with the International Genealogical Index System maintained by the Church of Jesus Christ of Latter-Day Saints and the censuses and indexes in English speaking territories and Canada.</para>
    '''<para>Part of the evolution of various Soundex implementations is to avoid matches between unrelated names.</para>
    '''<para>The jwSoundEx function can be used to process text and encrypt the text for storage as or soundex code. Similarly, queries on soundex versions of the text (after conversion) will return correct matches.</para>
    ''' </remarks>
    Public Function jmwSoundEx(ByVal WordString As String, ByVal LengthOption As Integer, ByVal CensusOption As Integer) As String
        Dim a As String
        Dim B As String
        Dim C As String
        Dim i As Integer
        Dim Temp As String
        Dim Pad As String = "0"

        Dim First As String = ""

        jmwSoundEx = ""
        If CensusOption > 0 Then LengthOption = 4
        If LengthOption > 0 Then Pad = LengthOption
        If Pad > 10 Then Pad = 10
        If Pad < 4 Then Pad = 4
        If Len(WordString) < 1 Then Exit Function

        Temp = UCase(WordString) 'Convert To Upper Case
        For i = 1 To Len(Temp) 'Remove punctuation
            a = Mid(Temp, i, 1)
            If a Like "[A-Z]" = False Then Temp = Replace(Temp, a, " ")
        Next i
        Temp = Trim(Temp)
        If Len(Temp) < 1 Then Exit Function

        If CensusOption < 1 Then
            'Drop an initial P before S or F
            a = Mid(Temp, 1, 1)
            B = Mid(Temp, 2, 1)
            If a = "P" And B = "S" Then Temp = Replace(Temp, "PS", "S", 1, 1)
            If a = "P" And B = "F" Then Temp = Replace(Temp, "PF", "F", 1, 1)
            'Change D G to _ G
            Temp = Replace(Temp, "DG", "_G")
            'Change G H to _ H
            Temp = Replace(Temp, "GH", "_H")
            'Change K N to _ N
            Temp = Replace(Temp, "KN", "_N")
            'Change G N to _ N
            Temp = Replace(Temp, "GN", "_N")
            'Change M B to M _
            Temp = Replace(Temp, "MB", "M_")
            'Change P H to F _
            Temp = Replace(Temp, "PH", "F_")
            'Change T C H to _ CH
            Temp = Replace(Temp, "TCH", "_CH")
            'Change M P S to M _ S
            Temp = Replace(Temp, "MPS", "M_S")
            'Change M P T to M _ T
            Temp = Replace(Temp, "MPT", "M_T")
            'Change M P Z to M _ Z
            Temp = Replace(Temp, "MPZ", "M_Z")
        End If
        'Remove delete characters
        Temp = Replace(Temp, "_", "")
        First = Mid(Temp, 1, 1)
        If First = "H" Or First = "W" Then
            a = Mid(Temp, 2)
            a = "-" & a
            Temp = a
        End If
        If CensusOption = 1 Then
            Temp = Replace(Temp, "H", ".")
            Temp = Replace(Temp, "W", ".")
        End If

        Temp = Replace(Temp, "A", "0")
        Temp = Replace(Temp, "E", "0")
        Temp = Replace(Temp, "I", "0")
        Temp = Replace(Temp, "O", "0")
        Temp = Replace(Temp, "U", "0")
        Temp = Replace(Temp, "Y", "0")
        Temp = Replace(Temp, "H", "0")
        Temp = Replace(Temp, "W", "0")
        Temp = Replace(Temp, "B", "1")
        Temp = Replace(Temp, "P", "1")
        Temp = Replace(Temp, "F", "1")
        Temp = Replace(Temp, "V", "1")
        Temp = Replace(Temp, "C", "2")
        Temp = Replace(Temp, "S", "2")
        Temp = Replace(Temp, "G", "2")
        Temp = Replace(Temp, "J", "2")
        Temp = Replace(Temp, "K", "2")
        Temp = Replace(Temp, "Q", "2")
        Temp = Replace(Temp, "X", "2")
        Temp = Replace(Temp, "Z", "2")
        Temp = Replace(Temp, "D", "3")
        Temp = Replace(Temp, "T", "3")
        Temp = Replace(Temp, "L", "4")
        Temp = Replace(Temp, "M", "5")
        Temp = Replace(Temp, "N", "5")
        Temp = Replace(Temp, "R", "6")
        If CensusOption = 1 Then Temp = Replace(Temp, ".", "")

        'Remove adjacent identical characters, except for preserved punctuation
        a = ""
        B = ""
        C = ""
        For i = 1 To Len(Temp)
            a = Mid(Temp, i, 1)
            B = Mid(Temp, i + 1, 1)
            If a <> B Then C = C & a
        Next i
        Temp = C
        If Len(Temp) < 1 Then Exit Function

        Temp = Replace(Temp, " ", "")
        Temp = Mid(Temp, 2) 'Shift one place left
        Temp = Replace(Temp, "0", "") 'Remove 0's
        a = New String("0"c, CInt(Pad))
        Temp = Temp + a
        Temp = Mid(Temp, 1, CInt(Pad) - 1) 'Truncate
        Temp = First & Temp
        jmwSoundEx = Temp
    End Function

    ''' <summary>
    '''Computes the numeric ceiling of the quotient of two numbers.
    ''' </summary>
    ''' <param name="x">Number to be rounded.</param>
    ''' <param name="Factor">The factor to round to. If the value of x divided by Factor is positive and greater than 0, the value of x is rounded up to the next non-zero number divisible by Factor.</param>
    ''' <returns>The numeric ceiling of the quotient of x and Factor.</returns>
    ''' <remarks></remarks>
    Public Function jwCeiling(ByVal x As Double, Optional ByVal Factor As Double = 1) As Double
        Return (Int(x / Factor) - (x / Factor - Int(x / Factor) > 0)) * Factor
    End Function

    ''' <summary>
    '''Value of a numeric string.
    ''' </summary>
    ''' <param name="x">Alphanumeric string containing numbers.</param>
    ''' <returns>Value of the string x, if the string is numeric, otherwise zero.</returns>
    ''' <remarks>
    '''This function converts as much of a string as possible to a double number, in the same way as the 
    '''Visual Basic Val function. If the conversion fails, the function returns zero.
    '''</remarks>
    Public Function jwVal(ByVal x As String) As Double
        Try
            Return Val(x)
        Catch ex As Exception
            Return 0
        End Try
    End Function

    ''' <summary>
    ''' Extracts the integer portion of a number from an alphanumeric string
    ''' </summary>
    ''' <param name="x">Alphanumeric string containing at most one number.</param>
    ''' <returns>The integer portion of number encoded in the string x. If no number can be extracted, the function returns zero.</returns>
    ''' <remarks>
    '''The string is read in the same way as the Visual Basic Val function; the function then returns the integer value, dropping any decimal portion of number. For example, "5.99" returns 5.
    ''' </remarks>
    Public Function jwIntVal(ByVal x As String) As Integer

        Try
            Return Int(Val(x))
        Catch ex As Exception
            Return 0
        End Try
    End Function

    ''' <summary>
    ''' Converts a string to a number in port and extension files.
    ''' </summary>
    ''' <param name="inValue">This value is converted in the same manner that the string is converted to a number in a port file or extension file. Valid values include numbers, strings, dates, and null.</param>
    ''' <returns>Numeric value. If inValue is numeric, the value is returned as is; if alphanumeric, the numerical value encoded in the string is returned; if the value is a date, it is converted to a serial number; if inValue is null, the function returns zero.</returns>
    ''' <remarks>This function has the same effect as using a string value in an arithmetical formula.</remarks>
    Public Function jwToDouble(ByVal inValue As Object) As Double
        Try
            Dim s As String = TypeName(inValue)
            Select Case s
                Case "Double", "Integer"
                    Return inValue
                Case "Date", "DateTime"
                    Dim dinValue As Date = inValue
                    Return dinValue.ToOADate
                Case "Nothing"
                    Return 0
                Case Else
                    Return jwVal(inValue)
            End Select
        Catch ex As Exception
            Return 0
        End Try
    End Function

    ''' <summary>
    '''Converts a number to a date
    ''' </summary>
    ''' <param name="inDate">This value is converted to a date. Valid values include numbers and strings. Dates are formatted D/M/Y.
    ''' Numbers are converted in a method identical to the DateTime.FromOADate method.</param>
    ''' <returns>Date value</returns>
    ''' <remarks>The error code indicates whether the conversion succeeded.</remarks>
    Public Function jwToDateFromDMY(ByVal inDate As String) As Date ' Retained for legacy code. Don't use
        Try
            Dim sss As String = System.Globalization.CultureInfo.CurrentCulture.NativeName
            Return Date.ParseExact(inDate, "DD/MM/YYYY hh:mm:ss A", System.Globalization.CultureInfo.CurrentCulture)
        Catch ex As Exception
        End Try
    End Function

    ''' <summary>
    ''' Converts a number to a date
    ''' </summary>
    ''' <param name="inDate">This value is converted to a date. 
    ''' Numbers are converted in a method identical to the DateTime.FromOADate method.</param>
    ''' <param name="fmt">The format in which inDate is converted.</param>
    ''' <returns>Date value</returns>
    ''' <remarks>On error returns jwToDateDefault and sets the flag bjwToDateConversionError to true.</remarks>
    Public Function jwStringToDateParseExact(ByVal inDate As String, ByVal fmt As String) As Date
        bjwToDateConversionError = False
        Try
            Return Date.ParseExact(inDate, fmt, System.Globalization.CultureInfo.CurrentCulture)
        Catch ex As Exception
        End Try
        bjwToDateConversionError = True
        Return jwToDateDefault
    End Function
    Public jwToDateDefault As Date
    Public bjwToDateConversionError As Boolean

    ''' <summary>
    ''' Converts a number to a date
    ''' </summary>
    ''' <param name="inDate">This value is converted to a date. Valid values include numbers and strings.
    ''' Numbers are converted in a method identical to the DateTime.FromOADate method.</param>
    ''' <returns>Date value</returns>
    ''' <remarks>The error code indicates whether the conversion succeeded.</remarks>
    Public Function jwStringToDateEx(ByVal inDate As String) As Date
        Dim JW_DATE_FORMATS() As String = New String() _
    {"g", "G", "d", "D", "f", "F", "yyyy/MM/dd", "MM/dd/yyyy", "dd/MM/yyyy", "yy/MM/dd", "MM/dd/yy", "dd/MM/yy"}
        Dim D1 As Date
        Try
            If Date.TryParseExact(inDate, JW_DATE_FORMATS, System.Globalization.CultureInfo.CurrentCulture, Globalization.DateTimeStyles.None, D1) Then
                Return D1
            End If
        Catch ex As Exception
        End Try
        Dim D2 As Date = jwToDateDefault
        bjwToDateConversionError = True
        Return D2
    End Function

    ''' <summary>
    ''' Converts a number to a date
    ''' </summary>
    ''' <param name="inDate">This value is converted to a date. Valid values include numbers and strings.
    ''' Numbers are converted in a method identical to the DateTime.FromOADate method.</param>
    ''' <returns>Date value</returns>
    ''' <remarks>The error code indicates whether the conversion succeeded.</remarks>
    Public Function jwStringToDate(ByVal inDate As String) As Date
        Dim D As Date = jwStringToDateParseExact(inDate, "g")
        If Not bjwToDateConversionError Then Return D
        D = jwStringToDateParseExact(inDate, "d")
        If Not bjwToDateConversionError Then Return D
        D = jwStringToDateParseExact(inDate, "yyyy/MM/dd")
        If Not bjwToDateConversionError Then Return D
        D = jwStringToDateParseExact(inDate, "MM/dd/yyyy")
        If Not bjwToDateConversionError Then Return D
        D = jwStringToDateParseExact(inDate, "dd/MM/yyyy")
        If Not bjwToDateConversionError Then Return D
        D = jwStringToDateParseExact(inDate, "yyyy/MM/dd")
        If Not bjwToDateConversionError Then Return D
        Return jwToDateDefault
    End Function

    ''' <summary>
    '''Converts a number to a date
    ''' </summary>
    ''' <param name="inDate">This value is converted to a date. Valid values include numbers, dates and strings.
    '''Numbers are converted in a method identical to the DateTime.FromOADate method.</param>
    ''' <returns>Date value</returns>
    ''' <remarks>The error code indicates whether the conversion succeeded.</remarks>
    Public Function jwToDate(ByVal inDate As Object) As Date
        bjwToDateConversionError = False
        Try
            Dim s As String = TypeName(inDate)
            Select Case s
                Case "Double", "Integer"
                    Return Date.FromOADate(inDate)
                Case "Date", "DateTime"
                    Return CDate(inDate)
                Case "String"
                    Return jwStringToDateEx(inDate)
                Case "Nothing"
                    Return jwToDateDefault
                Case Else
                    Return CDate(inDate)
            End Select
        Catch ex As Exception
            jwToDate = jwToDateDefault
            bjwToDateConversionError = True
        End Try
    End Function

    ''' <summary>
    '''Tests whether a cell contains no data.
    ''' </summary>
    ''' <param name="cell">The cell to be tested.</param>
    ''' <returns>The value of the test: true if the cell is empty, false otherwise.</returns>
    ''' <remarks>
    '''This function detects whether a cell has no contents.
    '''</remarks>
    Public Function IsCellBlank(ByVal cell As Object) As Boolean
        IsCellBlank = True
        If cell Is Nothing Then Exit Function
        If (cell.ToString = "") Then Exit Function
        IsCellBlank = False
    End Function

End Module
