''' <summary>
''' Holds an ordered list of ProcedureItem objects and a 0-based cursor into it. The next, prev and
''' setTest methods move the cursor only within bounds and report success as a Boolean. Out-of-range
''' lookups return one shared blank item instead of throwing. reset rewinds the cursor and resets
''' every item to nominal.
''' </summary>
Class Procedure

    Public name As String
    Public certnumber As String
    Public MeasurePresent As Boolean
    Public AdjustPresent As Boolean
    Public Items As List(Of ProcedureItem)
    Private EmptyItem As ProcedureItem
    Private currentItemIndex As Integer

    Public Sub New()
        Items = New List(Of ProcedureItem)
        EmptyItem = New ProcedureItem()
    End Sub

    Public ReadOnly Property CurrentItem() As ProcedureItem
        Get
            If currentItemIndex >= 0 AndAlso currentItemIndex < Items.Count Then
                Return Items.Item(currentItemIndex)
            Else
                Return EmptyItem
            End If
        End Get
    End Property

    ''' <summary>
    ''' Indexed from 1, unlike the cursor: index 1 returns Items(0).
    ''' </summary>
    Default Public ReadOnly Property SpecificItem(ByVal TIndex As Integer) As ProcedureItem
        Get
            If TIndex - 1 >= 0 AndAlso TIndex - 1 < Items.Count Then
                Return Items.Item(TIndex - 1)
            Else
                Return EmptyItem
            End If
        End Get
    End Property

    Public ReadOnly Property CurrentIndex() As Integer
        Get
            Return currentItemIndex
        End Get
    End Property

    Public Function maxItems() As Integer
        ' Returns 0 if Items has been set to Nothing.
        Try : Return Items.Count : Catch : Return 0 : End Try
    End Function

    Public Sub reset()
        currentItemIndex = 0
        For Each item As ProcedureItem In Items
            item.resetToNominal()
        Next
    End Sub

    ''' <summary>
    ''' At the last item the cursor stays put and False is returned.
    ''' </summary>
    Public Function [next]() As Boolean
        If currentItemIndex + 1 < Items.Count Then
            currentItemIndex = currentItemIndex + 1
            Return True
        End If
        Return False
    End Function

    Public Function prev() As Boolean
        If currentItemIndex - 1 >= 0 Then
            currentItemIndex = currentItemIndex - 1
            Return True
        End If
        Return False
    End Function

    Friend Function setTest(ByVal newIndex As Integer) As Boolean
        If newIndex >= 0 AndAlso newIndex < Items.Count Then
            currentItemIndex = newIndex
            Return True
        End If
        Return False
    End Function
End Class
