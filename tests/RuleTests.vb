Imports System.Windows.Forms
Imports AuctionWatcher_
Imports Xunit

''' <summary>The text cutting that every page parser and the settings reader rest on.</summary>
Public Class StringControlTests
    ''' <summary>
    ''' An empty pair, a missing end key and a missing start key all return "". An empty result
    ''' therefore cannot tell these cases apart.
    ''' </summary>
    <Fact>
    Public Sub GetBetween_TakesTheTextBetweenTheFirstKeysOrNothing()
        Assert.Equal("b", StringControl.GetBetween("a<b>c<d>", "<", ">"))
        Assert.Equal("", StringControl.GetBetween("a<>c", "<", ">"))
        Assert.Equal("", StringControl.GetBetween("a<bc", "<", ">"))
        Assert.Equal("", StringControl.GetBetween("abc>", "<", ">"))
    End Sub

    <Fact>
    Public Sub GetBetween2_CutsTheSourceAtTheEndKeySoTheNextCallFindsTheNextMatch()
        Dim src As String = "<TD>1</TD><TD>2</TD>"
        ' The call changes src: it is cut so that it starts at the end key of the match.
        Assert.Equal("1", StringControl.GetBetween2(src, "<TD>", "</TD>"))
        Assert.Equal("</TD><TD>2</TD>", src)
        Assert.Equal("2", StringControl.GetBetween2(src, "<TD>", "</TD>"))
        ' With no start key left, the call returns "" and leaves src as "</TD>", the end key of
        ' the second match.
        Assert.Equal("", StringControl.GetBetween2(src, "<TD>", "</TD>"))
        Assert.Equal("</TD>", src)
    End Sub

    <Fact>
    Public Sub DeleteHead_RemovesThroughTheKeyAndDeleteHead2ThroughItsFirstCharacter()
        Dim src As String = "ab<td>c<td>"
        Assert.Equal("c<td>", StringControl.DeleteHead(src, "<td>"))
        ' This returns "c<td>" because the first call already cut src to "c<td>", and a key that
        ' is absent leaves the text whole.
        Assert.Equal("c<td>", StringControl.DeleteHead(src, "<th>"))
        Dim src2 As String = "ab<td>c"
        ' Only the key's first character, "<", is removed along with the text before it. The
        ' result is also written back to src2.
        Assert.Equal("td>c", StringControl.DeleteHead2(src2, "<td>"))
        Assert.Equal("td>c", src2)
    End Sub
End Class

''' <summary>The list sort: text for the first columns, numbers with units for the others.</summary>
Public Class ComparerTests
    ''' <summary>
    ''' The first text becomes the item text and the rest become subitems, so cell n of the row is
    ''' the nth text counting from 0.
    ''' </summary>
    Private Shared Function Row(ByVal ParamArray cells() As String) As ListViewItem
        Return New ListViewItem(cells)
    End Function

    <Fact>
    Public Sub FirstColumnsCompareAsText()
        Dim c As New Comparer(2, SortOrder.Ascending)
        ' As text, "b100" sorts before "b99" because "1" comes before "9".
        Assert.True(c.Compare(Row("", "", "b100"), Row("", "", "b99")) < 0)
    End Sub

    <Fact>
    Public Sub TheEndTimeColumnComparesAsText()
        ' Fifteen empty cells put the date text at column 15.
        Dim cells() As String = Enumerable.Repeat("", 15).ToArray()
        Dim c As New Comparer(15, SortOrder.Ascending)
        ' The earlier day sorts first even though its hour is later, because text is compared from
        ' left to right.
        Assert.True(c.Compare(Row(cells.Concat({"2026年12月09日 10時00分"}).ToArray()), Row(cells.Concat({"2026年12月10日 09時00分"}).ToArray())) < 0)
    End Sub

    <Fact>
    Public Sub LaterColumnsCompareAsNumbersWithTheirUnits()
        Dim c As New Comparer(4, SortOrder.Ascending)
        ' Compared as numbers, 900 comes before 1,500 with the separator accepted. Compared as
        ' text, "9" would sort after "1".
        Assert.True(c.Compare(Row("", "", "", "", "900 円"), Row("", "", "", "", "1,500 円")) < 0)
        ' Units are scaled before comparing, so 45 minutes is less than 1 hour and 23 hours is
        ' less than 1 day.
        Assert.True(c.Compare(Row("", "", "", "", "45 分"), Row("", "", "", "", "1 時間")) < 0)
        Assert.True(c.Compare(Row("", "", "", "", "23 時間"), Row("", "", "", "", "1 日")) < 0)
        ' A cell that cannot be read as a number makes Compare throw instead of sorting it to one
        ' end.
        Assert.Throws(Of FormatException)(Function() c.Compare(Row("", "", "", "", "-"), Row("", "", "", "", "1")))
    End Sub

    <Fact>
    Public Sub DescendingTurnsTheOrderAndNoneOrOtherObjectsCompareEqual()
        ' 2 is below 10 as a number, so Descending turns the comparison positive.
        Assert.True(New Comparer(4, SortOrder.Descending).Compare(Row("", "", "", "", "2"), Row("", "", "", "", "10")) > 0)
        Assert.Equal(0, New Comparer().Compare(Row("a"), Row("b")))
        ' Arguments that are not ListViewItems compare as equal, as does a Comparer made with no
        ' column.
        Assert.Equal(0, New Comparer(0, SortOrder.Ascending).Compare("a", "b"))
    End Sub
End Class
