Public Class EngineCollectionBase
    Inherits CollectionBase

    ''' <summary>
    ''' A non-empty key is written onto the member through late binding, so the member must expose a
    ''' settable ItemKey; duplicate keys are accepted.
    ''' </summary>
    Public Function Add(ByVal objNewMember As Object, Optional ByRef ItemKey As String = "") As Object

        If ItemKey = "" Then
            List.Add(objNewMember)
        Else
            objNewMember.ItemKey = ItemKey
            List.Add(objNewMember)
        End If
        Return objNewMember
    End Function

    Public Function Amend(ByRef objUpdatedMember As Object, Optional ByRef ItemKey As String = "") As Object

        ' Every entry with this key is removed before the updated member is appended, so the
        ' member ends up last in the list.
        If ItemKey <> "" Then
            RemoveByKey(ItemKey)
            Add(objUpdatedMember, ItemKey)
        Else
            Remove(objUpdatedMember)
            Add(objUpdatedMember)
        End If
        Return objUpdatedMember
    End Function

    ''' <summary>
    ''' A String is treated as a key and removes every match; any other value is removed as an
    ''' object through the underlying list.
    ''' </summary>
    Public Sub Remove(ByRef Indentifier As Object)
        If TypeOf (Indentifier) Is String Then
            RemoveByKey(Indentifier)
        Else
            List.Remove(Indentifier)
        End If

    End Sub

    Public Default ReadOnly Property Item(ByVal Indentifier As Object) As Object
        Get
            ' Only an Integer selects by position; any other type, including Long, goes to key
            ' lookup.
            If TypeOf (Indentifier) Is Integer Then
                Return List.Item(Indentifier)
            Else
                Return ItemByKey(Indentifier)
            End If
        End Get
    End Property

    Public ReadOnly Property Count() As Integer
        Get
            Return List.Count
        End Get
    End Property

    Public Function Exists(ByVal Indentifier As Object) As Boolean

        ' Any failure, such as an index out of range, leaves the result at its default of False.
        On Error Resume Next

        If List Is Nothing Then Exit Function

        If List.Count = 0 Then Exit Function

        Exists = IIf(Item(Indentifier) Is Nothing, False, True)

    End Function

    Public Sub Clear()

        List.Clear()

    End Sub

    Public Function ItemByKey(ByRef Indentifier As String) As Object

        Dim obj As EngineClassBase = Nothing

        ItemByKey = Nothing

        ' Each entry is cast to EngineClassBase, so the list must hold only such objects; the
        ' first match is returned, and Nothing when none matches.
        For Each obj In List
            If obj.ItemKey = Indentifier Then
                ItemByKey = obj
                Exit For
            End If
        Next

    End Function

    Public Sub RemoveByKey(ByRef Indentifier As String)

        Dim obj As EngineClassBase
        Dim i As Integer

        ' Walking backwards keeps the unvisited indices valid as items are removed; for keys A, B,
        ' A at 0 to 2, index 2 and then index 0 go.
        For i = List.Count - 1 To 0 Step -1
            obj = List.Item(i)
            If obj.ItemKey = Indentifier Then
                Remove(obj)
            End If
        Next

    End Sub

    Public Function Contains(ByRef Indentifier As Object) As Boolean
        Dim srchIndentifier As Object
        srchIndentifier = Indentifier
        ' Matches the object itself, not its key.
        Return List.Contains(srchIndentifier)
    End Function

    ''' <summary>
    ''' Copies the non-Nothing entries aside, clears the list, and adds them back in their original
    ''' order.
    ''' </summary>
    Public Sub Refresh()
        Dim foundItem = New Object
        Dim Matched As IList = Nothing
        Matched = New List(Of Object)()
        For Each foundItem In List
            If Not foundItem Is Nothing Then
                Matched.Add(foundItem)
            End If
        Next
        If Not Matched Is Nothing Then
            List.Clear()
            For Each foundItem In Matched
                If Not foundItem Is Nothing Then
                    List.Add(foundItem)
                End If
            Next
        End If
    End Sub

End Class
