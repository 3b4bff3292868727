''' <summary>
''' Keeps named cell formats in a keyed Collection and uses bChanged to track edits. Add and the
''' Caption and Param setters set the flag, and Clear empties the list and resets it.
''' </summary>
Class clsCellFormats
    Public Items As New Collection
    Public bChanged As Boolean

    ''' <summary>
    ''' Collection.Add throws when Key is already present, and bChanged is then left unchanged.
    ''' </summary>
    Sub Add(ByVal f As clsCellFormat, ByVal Key As String)
        Items.Add(f, Key)
        bChanged = True
    End Sub

    Sub Clear()
        Dim iCount As Integer
        iCount = Items.Count
        ' Removing position 1 iCount times empties the collection, since each removal shifts the
        ' remaining items down.
        For i = 1 To iCount
            Items.Remove(1)
        Next i
        bChanged = False
    End Sub

    Public Property Count As Integer
        Get
            Dim res As Integer
            res = Items.Count
            Return res
        End Get

        Set(ByVal value As Integer)

        End Set
    End Property

    ''' <summary>
    ''' Positions start at 1. As the default property, it lets callers write formats(1) for the
    ''' first caption.
    ''' </summary>
    Default Property Caption(ByVal i As Integer) As String
        Get
            Dim f As clsCellFormat
            Dim res As String
            f = Items(i)
            res = f.Caption
            Return res
        End Get

        Set(ByVal value As String)
            Dim f As clsCellFormat
            f = Items(i)
            f.Caption = value
            bChanged = True
        End Set
    End Property

    Property Param(ByVal i As Integer) As String
        Get
            Dim f As clsCellFormat
            Dim res As String
            f = Items(i)
            res = f.Param
            Return res
        End Get

        Set(ByVal value As String)
            Dim f As clsCellFormat
            f = Items(i)
            f.Param = value
            bChanged = True
        End Set
    End Property

End Class
