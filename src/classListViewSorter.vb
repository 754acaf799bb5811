' Sorts ListView rows by one column for ListView.ListViewItemSorter, comparing the sub-item text
' at index mColumn of two rows in one of three ways. The column header picks the way:
' right-aligned text or a "#" in the header compares as numbers, a column whose Name contains
' "Date" compares by date, and any other column compares as plain text. mOrder decides whether the
' result is flipped for descending order.
Imports System
Imports System.Collections
Imports System.Windows.Forms

Public Class classListViewSorter
    Implements IComparer

    ''' <summary>
    ''' Index of the column being sorted, used both for ListView.Columns and for each item's
    ''' SubItems.
    ''' </summary>
    Public mColumn As Integer
    Public mOrder As SortOrder

    Public Sub New()
        mColumn = 0
    End Sub

    Public Sub New(ByVal column As Integer, ByVal Order As SortOrder)
        mColumn = column
        mOrder = Order
    End Sub

    Public Function Compare(ByVal x As Object, ByVal y As Object) As Integer Implements IComparer.Compare
        Dim strX As Object
        Dim strY As Object

        ' Numeric mode, so "10" sorts after "9"; as text, "10" would come first.
        If CType(x, ListViewItem).ListView.Columns(mColumn).TextAlign = HorizontalAlignment.Right Or InStr(CType(x, ListViewItem).ListView.Columns(mColumn).Text, "#") > 0 Then
            ' The descending branch swaps the operands, putting x's value in strY and y's value in
            ' strX, so the single comparison below returns the reversed result.
            If (mOrder = SortOrder.Ascending) Then
                ' Text that IsNumeric rejects, including blank cells, counts as 0 and sorts with
                ' zeros.
                If Not IsNumeric(CType(x, ListViewItem).SubItems(mColumn).Text) Then
                    strX = 0
                Else
                    strX = CType(CType(x, ListViewItem).SubItems(mColumn).Text, Single)
                End If

                If Not IsNumeric(CType(y, ListViewItem).SubItems(mColumn).Text) Then
                    strY = 0
                Else
                    strY = CType(CType(y, ListViewItem).SubItems(mColumn).Text, Single)
                End If
            Else
                If Not IsNumeric(CType(x, ListViewItem).SubItems(mColumn).Text) Then
                    strY = 0
                Else
                    strY = CType(CType(x, ListViewItem).SubItems(mColumn).Text, Single)
                End If

                If Not IsNumeric(CType(y, ListViewItem).SubItems(mColumn).Text) Then
                    strX = 0
                Else
                    strX = CType(CType(y, ListViewItem).SubItems(mColumn).Text, Single)
                End If
            End If

            ' Example, ascending with x = "12.5" and y = "3": 12.5 > 3, so 1 is returned and x
            ' goes after y.
            If strX > strY Then : Return 1
            ElseIf strX = strY Then : Return 0
            Else : Return -1
            End If
        Else
            'Try to cast it to a datetime:
            If InStr(CType(x, ListViewItem).ListView.Columns(mColumn).Name, "Date") > 0 Then
                ' Dates are rewritten as yyyyMMddHHmmss so that an ordinal text comparison matches
                ' time order; cells that are not dates become "" and sort before every date when
                ' ascending.
                If IsDate(CType(x, ListViewItem).SubItems(mColumn).Text) Then
                    strX = String.Format("{0:yyyyMMddHHmmss}", CType(CType(x, ListViewItem).SubItems(mColumn).Text, Date))
                Else
                    strX = ""
                End If

                If IsDate(CType(y, ListViewItem).SubItems(mColumn).Text) Then
                    strY = String.Format("{0:yyyyMMddHHmmss}", CType(CType(y, ListViewItem).SubItems(mColumn).Text, Date))
                Else
                    strY = ""
                End If
            Else
                strX = CType(x, ListViewItem).SubItems(mColumn).Text
                strY = CType(y, ListViewItem).SubItems(mColumn).Text
            End If

            If mOrder = SortOrder.Ascending Then : Return String.Compare(strX, strY)
            Else : Return String.Compare(strY, strX)
            End If
        End If
    End Function

End Class
