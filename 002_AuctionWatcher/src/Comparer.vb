''' <summary>
''' Sorts ListView rows by one column as an IComparer, such as a ListView's ListViewItemSorter. The
''' two-argument constructor chooses text or numeric comparison from the column index and stores the
''' sort order. Compare then reads that column's subitem text from both rows, compares it in the
''' chosen mode and negates the result for descending order.
''' </summary>
Public Enum ComparisonMode As Integer
    [String]
    Number
End Enum

Public Class Comparer
    Implements System.Collections.IComparer

    Public ComparisonMode As ComparisonMode
    Private Column As Integer
    Public SortOrder As System.Windows.Forms.SortOrder

    ''' <summary>
    ''' Leaves Column at 0, the mode at String and SortOrder at None, so Compare reports every pair
    ''' equal until SortOrder is set.
    ''' </summary>
    Public Sub New()
    End Sub

    Public Sub New(ByVal Column As Integer, ByVal sortOrder As System.Windows.Forms.SortOrder)
        ' The first four columns and 001's end time (column 15) sort as text; any other column sorts
        ' as a number.
        If Column < 4 OrElse Column = 15 Then
            ComparisonMode = AuctionWatcher_.ComparisonMode.String
        Else
            ComparisonMode = AuctionWatcher_.ComparisonMode.Number
        End If
        Me.Column = Column
        Me.SortOrder = sortOrder
    End Sub

    Function Compare(ByVal x As Object, ByVal y As Object) As Integer Implements IComparer.Compare
        Dim result As Integer = 0
        Dim CompareX, CompareY As String
        ' With no order, every pair counts as equal.
        If SortOrder = Windows.Forms.SortOrder.None Then
            Return result
        End If

        If Not TypeOf x Is ListViewItem OrElse Not TypeOf y Is ListViewItem Then
            Return 0
        End If

        ' ListViewの各行のオブジェクト
        Dim lviX As ListViewItem = CType(x, ListViewItem)
        Dim lviY As ListViewItem = CType(y, ListViewItem)

        ' 比較する列の値
        CompareX = lviX.SubItems.Item(Column).Text
        ' Column must be below each row's subitem count, or SubItems.Item throws.
        CompareY = lviY.SubItems.Item(Column).Text
        ' 値を比較して比較結果を返す
        Select Case ComparisonMode
            Case AuctionWatcher_.ComparisonMode.Number '数値で比較
                CompareX = Replace(CompareX, ",", "")
                CompareX = Replace(CompareX, " 円", "")
                CompareX = Replace(CompareX, " 分", "")
                ' Units become trailing zeros, so larger units rank higher: "1,200 円" gives 1200,
                ' "45 分" gives 45, "3 時間" gives 300 and "2 日" gives 20000.
                CompareX = Replace(CompareX, " 時間", "00")
                CompareX = Replace(CompareX, " 日", "0000")
                CompareY = Replace(CompareY, ",", "")
                CompareY = Replace(CompareY, " 円", "")
                CompareY = Replace(CompareY, " 分", "")
                CompareY = Replace(CompareY, " 時間", "00")
                CompareY = Replace(CompareY, " 日", "0000")
                ' Any text still left after the replacements, including an empty cell, makes
                ' Integer.Parse throw.
                Dim xInt As Integer = Integer.Parse(CompareX)
                Dim yInt As Integer = Integer.Parse(CompareY)
                result = xInt - yInt
            Case AuctionWatcher_.ComparisonMode.String '文字列で比較
                ' String.Compare is culture-sensitive and case-sensitive.
                result = String.Compare(CompareX, CompareY)
        End Select
        If SortOrder = Windows.Forms.SortOrder.Descending Then
            result = -result
        End If

        Return result

    End Function

End Class
