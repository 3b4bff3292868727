' Holds one column's query-by-example criteria as public fields, most of them a value beside a
' Boolean flag whose name starts with b, and copies every criterion into the wksQBE entry chosen
' by Column. A caller sets the fields and Column first, then calls SetColumn. No field is checked
' or changed on the way, so whatever the caller stored is what wksQBE receives.
Option Strict Off
Option Explicit On

Imports VB = Microsoft.VisualBasic

Public Class clsQBE
  Public bUsed As Boolean
  Public Band As Boolean
  Public bItemsContaining As Boolean
  Public ItemsContaining As String
  Public bItemsEQ As Boolean
  Public ItemsEQ As String
  Public bItemsGE As Boolean
  Public ItemsGE As String
  Public bItemsLE As Boolean
  Public ItemsLE As String
  Public bItems0 As Boolean
  Public bItems0Trailing As Boolean
  Public Items0Trailing As String
  Public bPositiveItems As Boolean
  Public bNegativeItems As Boolean
  Public bBlankItems As Boolean
  Public bMixedCase As Boolean
  Public bLowerCase As Boolean
  Public bUpperCase As Boolean
  Public bPunctuation As Boolean
  Public bItemsOlderThan As Boolean
  Public ItemsOlderThan As Date
  Public bItemsYoungerThan As Boolean
  Public ItemsYoungerThan As Date
  Public bYearEquals As Boolean
  Public YearEquals As Integer
  Public bMonthEquals As Boolean
  Public MonthEquals As Integer
  Public bDayEquals As Boolean
  Public DayEquals As Integer
  Public bDOWEquals As Boolean
  Public DOWEquals As Integer
  Public bDatesBetween As Boolean
  ''' <summary>
  ''' DatesBetween1 and DatesBetween2 are kept in the order given; nothing here swaps them or
  ''' requires the first to be earlier.
  ''' </summary>
  Public DatesBetween1 As Date
  Public DatesBetween2 As Date
  Public bItemsOlderThanDays As Boolean
  Public ItemsOlderThanDays As Integer
  ''' <summary>
  ''' ItemsOlderThanDaysDate is a separate field from ItemsOlderThanDays. Nothing here computes one
  ''' from the other, so the caller must keep both consistent.
  ''' </summary>
  Public ItemsOlderThanDaysDate As Date
  Public bBlankDates As Boolean

  ''' <summary>
  ''' Column is only the index into wksQBE; it is the one field SetColumn reads but does not copy.
  ''' </summary>
  Public Column As Integer

  ''' <summary>
  ''' Copies field by field rather than storing this object, so later edits to this instance do not
  ''' reach wksQBE until SetColumn runs again.
  ''' </summary>
  Public Sub SetColumn()

    ' Each line indexes wksQBE(Column) anew. Column must already refer to a valid entry before the
    ' call.
    wksQBE(Column).bUsed = bUsed
    wksQBE(Column).Band = Band
    wksQBE(Column).bItemsContaining = bItemsContaining
    wksQBE(Column).ItemsContaining = ItemsContaining
    wksQBE(Column).bItemsEQ = bItemsEQ
    wksQBE(Column).ItemsEQ = ItemsEQ
    wksQBE(Column).bItemsGE = bItemsGE
    wksQBE(Column).ItemsGE = ItemsGE
    wksQBE(Column).bItemsLE = bItemsLE
    wksQBE(Column).ItemsLE = ItemsLE
    wksQBE(Column).bItems0 = bItems0
    wksQBE(Column).bItems0Trailing = bItems0Trailing
    wksQBE(Column).Items0Trailing = Items0Trailing
    wksQBE(Column).bPositiveItems = bPositiveItems
    wksQBE(Column).bNegativeItems = bNegativeItems
    wksQBE(Column).bBlankItems = bBlankItems
    wksQBE(Column).bMixedCase = bMixedCase
    wksQBE(Column).bLowerCase = bLowerCase
    wksQBE(Column).bUpperCase = bUpperCase
    wksQBE(Column).bPunctuation = bPunctuation
    wksQBE(Column).bItemsOlderThan = bItemsOlderThan
    wksQBE(Column).ItemsOlderThan = ItemsOlderThan
    wksQBE(Column).bItemsYoungerThan = bItemsYoungerThan
    wksQBE(Column).ItemsYoungerThan = ItemsYoungerThan
    wksQBE(Column).bYearEquals = bYearEquals
    wksQBE(Column).YearEquals = YearEquals
    wksQBE(Column).bMonthEquals = bMonthEquals
    wksQBE(Column).MonthEquals = MonthEquals
    wksQBE(Column).bDayEquals = bDayEquals
    wksQBE(Column).DayEquals = DayEquals
    wksQBE(Column).bDOWEquals = bDOWEquals
    wksQBE(Column).DOWEquals = DOWEquals
    wksQBE(Column).bDatesBetween = bDatesBetween
    wksQBE(Column).DatesBetween1 = DatesBetween1
    wksQBE(Column).DatesBetween2 = DatesBetween2
    wksQBE(Column).bItemsOlderThanDays = bItemsOlderThanDays
    wksQBE(Column).ItemsOlderThanDays = ItemsOlderThanDays
    wksQBE(Column).ItemsOlderThanDaysDate = ItemsOlderThanDaysDate
    ' bBlankDates is the last criterion copied. The method returns nothing and leaves every field
    ' of this instance, Column included, as it was.
    wksQBE(Column).bBlankDates = bBlankDates
  End Sub
End Class
