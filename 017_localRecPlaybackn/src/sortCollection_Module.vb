Option Explicit On

Module sortCollection_Module

    ''' <summary>
    ''' Insertion sort into a new collection that leaves colStrings unchanged. The default 1 is
    ''' CompareMethod.Text, which ignores case; 0 is Binary.
    ''' </summary>
    Function CopySort(ByRef colStrings As Collection, Optional ByRef vbCompareMethod As Object = 1) As Collection
        'Docstring:                 SortCollection
        'Category:                  Text Processing (Configuration and Environment)
        'Extra Module Functions:    No.
        'Arguments:                 colStrings - The collection with the values to sort.
        '                           vbCompareMethod - intended CompareMethod to order values.
        'Returns:                   Sorted collection.
        'Purpose:                   Returns a copy of the collection with its values in sorted order.

        Dim v As Object
        Dim vElem As Object
        Dim iHold1 As Short
        Dim colSort As New Collection

        For Each v In colStrings
            iHold1 = 0
            For Each vElem In colSort
                ' Stopping at the first element greater than v keeps equal values in their input
                ' order.
                If StrComp(CStr(vElem), CStr(v), CType(CInt(vbCompareMethod), CompareMethod)) > 0 Then Exit For
                iHold1 = iHold1 + 1
            Next vElem

            ' For example, colSort {"a","c"} and v "b" give iHold1 = 1, so "b" goes after item 1.
            ' Zero means v sorts before every item.
            If iHold1 Then
                colSort.Add(v, , , iHold1)
            Else
                If colSort.Count > 0 Then
                    colSort.Add(v, , 1)
                Else
                    colSort.Add(v)
                End If
            End If
        Next v

        CopySort = colSort

    End Function

End Module
