' Reads Windows and Excel locale settings into module-level fields and uses them to build
' locale-correct number and date formats, R1C1 references and formula text. SetLocaleInfo copies
' the thread culture's date, time and number patterns. InitializeExcelCulture then reads Excel's
' language data and Application.International values, wrapping those reads in SetExcelCulture and
' ResetExcelCulture. It translates the date and time patterns captured earlier, so SetLocaleInfo
' must run first. The expression builders translate each function name once, cache it, and join
' arguments with Excel's list separator.
Imports Microsoft.Office.Interop

Module modExcelInternational
    Public LocaleShortDate As String
    Public LocaleLongDate As String
    Public xlLocaleShortDate As String
    Public xlLocaleLongDate As String

    Public LocaleShortTime As String
    Public LocaleLongTime As String
    Public xlLocaleShortTime As String
    Public xlLocaleLongTime As String

    Public LocaleAMIndicator As String
    Public LocalePMIndicator As String
    Public xlGeneralNumberFormat As String

    Public xlaDateFormat As String
    Public xlVersion As Integer = 0
    Public xlVersionReg As Integer = 0
    Public xlInstalledLanguage As Integer = 1033
    Public xlUILanguage As Integer = 1033
    Public xlHelpLanguage As Integer = 1033
    Public xlHwnd As Integer = 0
    Public xlWindow As Win32WindowWrapper = Nothing
    ''' <summary>
    ''' With On Error Resume Next, a property that fails leaves its field at its previous value and
    ''' the remaining reads still run. It reads CultureInfo.CurrentCulture, so calling it while
    ''' SetExcelCulture's override is active would capture the override culture instead.
    ''' </summary>
    Public Sub SetLocaleInfo()

        On Error Resume Next

        ' IsEnglishCulture tests this value, so before this runs it answers for the "en-US"
        ' default.
        xlThreadCulture = Globalization.CultureInfo.CurrentCulture.Name
        xlLCID = Globalization.CultureInfo.CurrentCulture.LCID
        LocaleShortDate = Globalization.CultureInfo.CurrentCulture.DateTimeFormat.ShortDatePattern
        LocaleLongDate = Globalization.CultureInfo.CurrentCulture.DateTimeFormat.LongDatePattern
        LocaleAMIndicator = Globalization.CultureInfo.CurrentCulture.DateTimeFormat.AMDesignator
        LocalePMIndicator = Globalization.CultureInfo.CurrentCulture.DateTimeFormat.PMDesignator
        LocaleShortTime = Globalization.CultureInfo.CurrentCulture.DateTimeFormat.ShortTimePattern
        LocaleLongTime = Globalization.CultureInfo.CurrentCulture.DateTimeFormat.LongTimePattern
        LocaleDecimalSymbol = Globalization.CultureInfo.CurrentCulture.NumberFormat.NumberDecimalSeparator
        LocaleDigitGroupingSymbol = Globalization.CultureInfo.CurrentCulture.NumberFormat.NumberGroupSeparator

    End Sub
    Public xlThreadCulture As String = "en-US"
    Public xlLCID As Integer = 1033
    Public ExcelCulture As String = ""
    Public bExcelCultureConflict As Boolean = False
    Public bExcelCultureConflictMessageDisplayed As Boolean = False
    Public ExcelCultureConflictMessage As String = ""

    Public Sub InitializeExcelCulture()

        DebugPrint(".NET Version: " & Environment.Version.ToString)

        Try
            ' If the registry read fails anywhere, the language fields keep 1033 and
            ' xlFunctionsLanguage keeps "en".
            Dim xlRegistry As New clsRegisterOfficeCOMAddin("Excel", "WelleRia.AddinModule", False)
            xlInstalledLanguage = xlRegistry.InstallLanguage
            xlUILanguage = xlRegistry.UILanguage
            xlHelpLanguage = xlRegistry.HelpLanguage
            xlVersionReg = jwIntVal(xlRegistry.xlVersion)
            ' Keeps only the two-letter language part in lower case: 1031 becomes "de-DE" and then
            ' "de". An LCID that yields no culture falls back to "en-US", giving "en".
            xlFunctionsLanguage = CultureNameFromLCID(xlInstalledLanguage).Substring(0, 2).ToLower
        Catch ex As Exception
        End Try

        ' A saved ExcelCulture setting takes priority over anything derived below.
        ExcelCulture = xlaGetSetting("Settings", "ExcelCulture", "", False)

        Try
            ' The value is not kept. Only whether the International call throws matters, and a
            ' throw is treated as a language conflict.
            Dim CC As String = AddinModule.ExcelApp.International(Excel.XlApplicationInternational.xlCountryCode)
        Catch ex As Exception
            bExcelCultureConflict = True
            ExcelCultureConflictMessage = "Excel's installed language is different from your Windows language setting. "
            ExcelCultureConflictMessage = ExcelCultureConflictMessage & THISAPP & " may produce unexpected results with locale sensitive data. "
            ' The installed Excel language becomes the override only when no saved setting
            ' supplied one.
            If ExcelCulture = "" Then
                ExcelCulture = CultureNameFromLCID(xlInstalledLanguage)
            End If
            ExcelCultureConflictMessage = ExcelCultureConflictMessage & "Check the website or contact support for a .NET 4 version of " & THISAPP
        End Try

        If ExcelCulture <> "" Then
            DebugPrint("ExcelCulture Override: " & ExcelCulture)
        End If

        ' Switches the thread culture to ExcelCulture, if one is set, for the Excel reads below.
        ' ResetExcelCulture at the end of this method restores it.
        SetExcelCulture()

        Try
            xlVersion = jwIntVal(AddinModule.ExcelApp.Version)
        Catch ex As Exception
            DebugPrint("Warning: Can't get version from ExcelApp")
        End Try
        ' Zero means the version could not be read from Excel or parsed, so the registry value is
        ' used instead.
        If xlVersion = 0 Then
            xlVersion = xlVersionReg
        End If

        ' Before version 12 the three selection arrays are sized to xlaMaxCols; otherwise they get
        ' 1001 slots (0 to 1000).
        If xlVersion < 12 Then
            ReDim xlColsSelected(xlaMaxCols)
            ReDim xlColsSelectedN(xlaMaxCols)
            ReDim xlSelectedColumns(xlaMaxCols)
        Else
            ReDim xlColsSelected(1000)
            ReDim xlColsSelectedN(1000)
            ReDim xlSelectedColumns(1000)
        End If

        ' If Hwnd cannot be read, xlHwnd stays 0 and the wrapper below is still built from it.
        Try
            xlHwnd = AddinModule.ExcelApp.Hwnd
        Catch ex As Exception

        End Try

        Try

            xlWindow = New Win32WindowWrapper(xlHwnd)

        Catch ex As Exception
        End Try

        ' xlInternational returns an Object, so Excel's Boolean is compared as text. The default
        ' "False" keeps English function names when the call fails.
        bExcelNonEnglishFunctions = (xlInternational(Excel.XlApplicationInternational.xlNonEnglishFunctions, "False") = "True")
        xlRCLocaleRow = xlInternational(Excel.XlApplicationInternational.xlUpperCaseRowLetter, "R")
        xlRCLocaleCol = xlInternational(Excel.XlApplicationInternational.xlUpperCaseColumnLetter, "C")
        xlRCLocaleLeftBracket = xlInternational(Excel.XlApplicationInternational.xlLeftBracket, "[")
        xlRCLocaleRightBracket = xlInternational(Excel.XlApplicationInternational.xlRightBracket, "]")
        ' These read the Locale* patterns filled in by SetLocaleInfo and rewrite their codes into
        ' Excel's own letters.
        xlLocaleShortDate = xlLocaleDate(LocaleShortDate)
        xlLocaleLongDate = xlLocaleDate(LocaleLongDate)
        xlLocaleShortTime = xlLocaleTime(LocaleShortTime)
        xlLocaleLongTime = xlLocaleTime(LocaleLongTime)
        xlaDateFormat = xlLocaleShortDate

        ' Parentheses and quotes are fixed here and not read from Excel. Only the list separator
        ' is localized.
        localeFunctionOpenParen = "("
        localeFunctionCloseParen = ")"
        localeFunctionOpenQuote = Chr(34)
        localeFunctionCloseQuote = Chr(34)
        localeListSeparator = xlInternational(Excel.XlApplicationInternational.xlListSeparator, ",")

        DebugPrint("Excel Version from App: " & CStr(xlVersion) & " " & IIf(x3264.bApp64, "x64", "x86"))
        DebugPrint("Excel Version from Registry: " & CStr(xlVersionReg))

        DebugPrint("Excel Thread Culture: " & CStr(xlLCID) & " " & xlThreadCulture)
        DebugPrint("Excel Installed Language: " & CStr(xlInstalledLanguage) & " " & CultureNameFromLCID(xlInstalledLanguage))
        DebugPrint("Excel UI Language: " & CStr(xlUILanguage) & " " & CultureNameFromLCID(xlUILanguage))
        DebugPrint("Excel Help Language: " & CStr(xlHelpLanguage) & " " & CultureNameFromLCID(xlHelpLanguage))
        xlCountryCode = xlInternational(Excel.XlApplicationInternational.xlCountryCode, "1")
        xlCountrySetting = xlInternational(Excel.XlApplicationInternational.xlCountrySetting, "1")
        xlGeneralNumberFormat = xlInternational(Excel.XlApplicationInternational.xlGeneralFormatName, "General")
        DebugPrint("Excel Country Code: " & xlCountryCode)
        DebugPrint("Excel Country Setting: " & xlCountrySetting)
        DebugPrint("Excel General Number Format: " & xlGeneralNumberFormat)
        ' Logs the localized form of cell 1,1, for example "R1C1", or "Z1S1" when the row letter
        ' is Z and the column letter is S.
        DebugPrint("Excel R1C1 Format: " & xlRC(1, 1))
        DebugPrint("Excel Short Date: " & xlLocaleShortDate)
        DebugPrint("Excel Long Date: " & xlLocaleLongDate)
        DebugPrint("Excel Short Time: " & xlLocaleShortTime)
        DebugPrint("Excel Long Time: " & xlLocaleLongTime)

        ResetExcelCulture()

    End Sub
    ''' <summary>
    ''' Holds the culture replaced by SetExcelCulture. While it is not Nothing an override is
    ''' active, so a second SetExcelCulture cannot overwrite the saved original.
    ''' </summary>
    Private oldCI As System.Globalization.CultureInfo
    Public xlCountryCode As String
    Public xlCountrySetting As String
    ''' <summary>
    ''' Returns "en-US" whenever the LCID cannot be turned into a CultureInfo. Passing False makes
    ''' the culture ignore user overrides from the control panel.
    ''' </summary>
    Public Function CultureNameFromLCID(ByVal lcid As Integer) As String
        CultureNameFromLCID = "en-US"

        Try
            Dim c As New Globalization.CultureInfo(lcid, False)
            CultureNameFromLCID = c.Name
        Catch ex As Exception

        End Try
    End Function
    ''' <summary>
    ''' Does nothing when there is no override or when one is already active. Each effective call
    ''' must be paired with ResetExcelCulture.
    ''' </summary>
    Public Sub SetExcelCulture()

        If ExcelCulture = "" Then Exit Sub
        If oldCI IsNot Nothing Then Exit Sub

        oldCI = Threading.Thread.CurrentThread.CurrentCulture
        Threading.Thread.CurrentThread.CurrentCulture = New System.Globalization.CultureInfo(ExcelCulture)

    End Sub
    ''' <summary>
    ''' Restores the saved culture and clears oldCI so the next SetExcelCulture can save again. If
    ''' ExcelCulture was emptied in between, the restore is skipped and the override stays.
    ''' </summary>
    Public Sub ResetExcelCulture()

        If ExcelCulture = "" Then Exit Sub
        If oldCI Is Nothing Then Exit Sub

        Threading.Thread.CurrentThread.CurrentCulture = oldCI
        oldCI = Nothing

    End Sub
    Public xlRCLocaleRow As String = "R"
    Public xlRCLocaleCol As String = "C"
    Public xlRCLocaleLeftBracket As String = "["
    Public xlRCLocaleRightBracket As String = "]"

    ''' <summary>
    ''' Uses Excel's localized letters. With row letter Z and column letter S, xlRC(3, 4) gives
    ''' "Z3S4".
    ''' </summary>
    Public Function xlRC(ByVal r As Integer, ByVal c As Integer) As String
        xlRC = xlRCLocaleRow & r & xlRCLocaleCol & c
    End Function

    ''' <summary>
    ''' Falls back to dfltValue when Excel cannot be reached or rejects the index, and records the
    ''' error text in LastExceptionMessage.
    ''' </summary>
    Public Function xlInternational(ByVal Index As Object, ByVal dfltValue As Object) As Object

        xlInternational = dfltValue

        Try
            xlInternational = AddinModule.ExcelApp.International(Index)
        Catch ex As Exception
            LastExceptionMessage = ex.Message
        End Try

    End Function

    ''' <summary>
    ''' Accepts either a "(row, col)" pair or an R1C1-style string. If nothing can be parsed, the
    ''' row is 1.
    ''' </summary>
    Public Function xlGetRowFromRC(ByVal rc As String) As Integer

        Dim icomma As Integer
        Dim ir As Integer = 1
        On Error Resume Next
        ' Text comparison makes every InStr here case-insensitive.
        icomma = InStr(1, rc, ",", CompareMethod.Text)
        If icomma > 0 Then
            ' Skips the leading character: for "(12, 34)" the comma is at position 4, so Mid(rc,
            ' 2, 2) gives "12".
            Dim srow As String = Mid(rc, 2, icomma - 2)
            ir = jwIntVal(srow)
            Return ir
        End If
        Dim ichar As Integer = InStr(1, rc, xlRCLocaleCol, CompareMethod.Text)
        ' Falls back to the English "C" when the localized column letter is absent.
        If ichar = 0 Then ichar = InStr(1, rc, "C", CompareMethod.Text)
        If ichar > 1 Then
            Dim sRow As String = Mid(rc, 1, ichar - 1)
            ' For "R12C34", ichar is 4, so sRow is "R12" and dropping its first letter leaves
            ' "12".
            ir = jwIntVal(Mid(sRow, 2))
        End If
        Return ir
    End Function

    Public Function xlGetColFromRC(ByVal rc As String) As Integer
        Dim icomma As Integer
        Dim ic As Integer = 1
        On Error Resume Next
        icomma = InStr(1, rc, ",", CompareMethod.Text)

        If icomma > 0 Then
            ' Skips the comma and the character after it: "(12, 34)" passes "34)" to jwVal.
            Dim sCol As String = Mid(rc, icomma + 2)
            ic = CInt(jwVal(sCol))
            Return ic
        End If
        Dim ichar As Integer = InStr(1, rc, xlRCLocaleCol, CompareMethod.Text)
        If ichar = 0 Then ichar = InStr(1, rc, "C", CompareMethod.Text)
        ' If no column letter is found, ichar is 0 and the whole string goes to jwVal.
        Dim s As String = Mid(rc, ichar + 1)
        ic = CInt(jwVal(s))

        Return ic
    End Function

    Public Function IsEnglishCulture() As Boolean
        ' Only names with a region match: "en-GB" is True, but a bare "en" is False.
        IsEnglishCulture = xlThreadCulture.StartsWith("en-")
    End Function

    ''' <summary>
    ''' Chr(0) holds the decimal points aside so grouping and decimal symbols can swap without
    ''' clashing. With "," as the decimal symbol and "." for grouping, "#,##0.00" becomes "#,##0" +
    ''' Chr(0) + "00", then "#.##0" + Chr(0) + "00", then "#.##0,00".
    ''' </summary>
    Public Function xlLocaleFormat(ByVal fmtString As String) As String
        Dim ret As String
        ret = Replace(fmtString, ".", Chr(0))
        ret = Replace(ret, ",", LocaleDigitGroupingSymbol)
        ret = Replace(ret, Chr(0), LocaleDecimalSymbol)
        xlLocaleFormat = ret
    End Function
    ''' <summary>
    ''' Replace is case-sensitive here, so "M" (month) and "m" are told apart. With codes j, M and t
    ''' and separator ".", "dd/MM/yyyy" becomes "tt.MM.jjjj". The replacements run in order, so a
    ''' code that equals a later letter is replaced again.
    ''' </summary>
    Public Function xlLocaleDate(ByVal fmtString As String) As String
        Dim ret As String = fmtString
        Try
            ret = Replace(ret, "y", xlInternational(Excel.XlApplicationInternational.xlYearCode, "y"))
            ret = Replace(ret, "M", xlInternational(Excel.XlApplicationInternational.xlMonthCode, "M"))
            ret = Replace(ret, "d", xlInternational(Excel.XlApplicationInternational.xlDayCode, "d"))
            ret = Replace(ret, "/", xlInternational(Excel.XlApplicationInternational.xlDateSeparator, "/"))
        Catch ex As Exception

        End Try

        Return ret

    End Function
    ''' <summary>
    ''' Only uppercase "H" (24-hour) is mapped to Excel's hour code, and "tt" becomes "AM/PM": "h:mm
    ''' tt" gives "h:mm AM/PM".
    ''' </summary>
    Public Function xlLocaleTime(ByVal fmtString As String) As String
        Dim ret As String = fmtString
        Try
            ret = Replace(ret, "H", xlInternational(Excel.XlApplicationInternational.xlHourCode, "h"))
            ret = Replace(ret, "m", xlInternational(Excel.XlApplicationInternational.xlMinuteCode, "m"))
            ret = Replace(ret, "s", xlInternational(Excel.XlApplicationInternational.xlSecondCode, "s"))
            ret = Replace(ret, ":", xlInternational(Excel.XlApplicationInternational.xlTimeSeparator, ":"))
            ret = Replace(ret, "tt", "AM/PM")
        Catch ex As Exception

        End Try
        Return ret
    End Function

    ''' <summary>
    ''' Fixed punctuation shared by every expression builder below.
    ''' </summary>
    Private localeFunctionOpenParen As String = "("
    Private localeFunctionCloseParen As String = ")"
    Private localeFunctionOpenQuote As String = Chr(34)
    Private localeFunctionCloseQuote As String = Chr(34)
    ''' <summary>
    ''' Set from Excel's list separator in InitializeExcelCulture, for example ";" in many European
    ''' locales.
    ''' </summary>
    Public localeListSeparator As String = ","
    Public LocaleDecimalSymbol As String = "."
    Public LocaleDigitGroupingSymbol As String = ","

    Public bExcelNonEnglishFunctions As Boolean = False
    Public xlFunctions As clsExcelFunctions = Nothing

    ''' <summary>
    ''' Empty means the name is not translated yet. After the first call the cached name is reused,
    ''' even if the language changes later.
    ''' </summary>
    Private localeHyperlinkFunction As String = ""

    Public xlFunctionsLanguage As String = "en"

    Public Function xlHyperlinkExpression(ByVal hAddy As String, ByVal hText As String) As String
        If localeHyperlinkFunction = "" Then
            localeHyperlinkFunction = xlTranslateFunctionName("HYPERLINK")
        End If
        ' Double quotes in the arguments are doubled. Example with a ";" list separator: HYPERLINK("a";"b").
        xlHyperlinkExpression = localeHyperlinkFunction & _
            localeFunctionOpenParen & _
            localeFunctionOpenQuote & EscapeVBQuotes(hAddy) & localeFunctionCloseQuote & _
            localeListSeparator & _
            localeFunctionOpenQuote & EscapeVBQuotes(hText) & localeFunctionCloseQuote & _
            localeFunctionCloseParen


    End Function

    ''' <summary>
    ''' Per-function caches that work like localeHyperlinkFunction, each filled on its builder's
    ''' first call.
    ''' </summary>
    Private localeSumFunction As String = ""
    Private localeIntFunction As String = ""
    Private localeAverageFunction As String = ""
    Private localeMaxFunction As String = ""
    Private localeMinFunction As String = ""
    Private localeIFFunction As String = ""

    ''' <summary>
    ''' The argument is inserted verbatim: xlSumExpression("A1:A3") gives "SUM(A1:A3)" when English
    ''' names are in use.
    ''' </summary>
    Public Function xlSumExpression(ByVal fnParm As String) As String
        If localeSumFunction = "" Then
            localeSumFunction = xlTranslateFunctionName("SUM")
        End If
        xlSumExpression = localeSumFunction & localeFunctionOpenParen & fnParm & localeFunctionCloseParen
    End Function
    Public Function xlIntExpression(ByVal fnParm As String) As String
        If localeIntFunction = "" Then
            localeIntFunction = xlTranslateFunctionName("INT")
        End If
        xlIntExpression = localeIntFunction & localeFunctionOpenParen & fnParm & localeFunctionCloseParen
    End Function
    Public Function xlAverageExpression(ByVal fnParm As String) As String
        If localeAverageFunction = "" Then
            localeAverageFunction = xlTranslateFunctionName("AVERAGE")
        End If
        xlAverageExpression = localeAverageFunction & localeFunctionOpenParen & fnParm & localeFunctionCloseParen
    End Function
    Public Function xlMaxExpression(ByVal fnParm As String) As String
        If localeMaxFunction = "" Then
            localeMaxFunction = xlTranslateFunctionName("MAX")
        End If
        xlMaxExpression = localeMaxFunction & localeFunctionOpenParen & fnParm & localeFunctionCloseParen
    End Function
    ''' <summary>
    ''' The three arguments are joined with the localized separator: with ";" the result is
    ''' IF(c;t;f).
    ''' </summary>
    Public Function xlIFExpression(ByVal fnCriteria As String, ByVal trueParam As String, ByVal falseParam As String) As String
        If localeIFFunction = "" Then
            localeIFFunction = xlTranslateFunctionName("IF")
        End If
        xlIFExpression = localeIFFunction & _
                           localeFunctionOpenParen & fnCriteria & localeListSeparator & trueParam & localeListSeparator & falseParam & localeFunctionCloseParen
    End Function
    Public Function xlMinExpression(ByVal fnParm As String) As String
        If localeMinFunction = "" Then
            localeMinFunction = xlTranslateFunctionName("MIN")
        End If
        xlMinExpression = localeMinFunction & localeFunctionOpenParen & fnParm & localeFunctionCloseParen
    End Function

    ''' <summary>
    ''' The name is assigned first, so it comes back unchanged, though never upper-cased, when Excel
    ''' uses English function names, when the language is "en", or when translation throws. Only the
    ''' translation lookup uses the upper-cased name. The clsExcelFunctions instance is created on
    ''' first need and then reused.
    ''' </summary>
    Public Function xlTranslateFunctionName(ByVal fnName As String) As String
        xlTranslateFunctionName = fnName

        If Not bExcelNonEnglishFunctions Then Exit Function
        If xlFunctionsLanguage = "en" Then Exit Function

        Try
            If xlFunctions Is Nothing Then
                xlFunctions = New clsExcelFunctions()
            End If

            xlTranslateFunctionName = xlFunctions.xlateFunction(fnName.ToUpper, xlFunctionsLanguage)
        Catch ex As Exception

        End Try

    End Function

End Module
