'コンボとテキストボックス
Public Class ComboTests

    '親フォームに載せる
    Private Function OnForm(Of T As Control)(ByVal c As T) As T
        ' The control goes on a new, never-shown form beside a Label named ToolTip1. Code that
        ' looks for ToolTip1 on the control's form then finds it, and the test can read its Text.
        Dim f As New Form
        f.Controls.Add(c)
        f.Controls.Add(New Label With {.Name = "ToolTip1"})
        Return c
    End Function

    Private Function Items(ByVal l As IList) As String()
        Return l.Cast(Of Object).Select(Function(o) CStr(o)).ToArray
    End Function

    <Fact>
    Public Sub CommentCombosListDistinctValues()
        Fresh()
        gintTeach = 4 : ReDim Teach(4) : InitTbTeach(Teach)
        ' Teacher 4's " A" differs from "A" only by a leading space. The expected list has one
        ' "A", so values are trimmed before repeats are dropped.
        Teach(1).strZoku2 = "A" : Teach(3).strZoku2 = "B" : Teach(4).strZoku2 = " A" : Teach(1).strZoku4 = "x"
        gintLesson = 2 : ReDim Lesson(2) : InitTbLesson(Lesson)
        Lesson(2).strZoku2 = "理"
        Dim cb = OnForm(New ComboBox)
        Dim tip = cb.FindForm.Controls("ToolTip1")
        sComb1Set(cb, "")
        Assert.Equal({"", "A", "B"}, Items(cb.Items))
        Assert.Equal(2, cb.SelectedIndex)
        Assert.Equal("登録されている科コメントにチェックをつけます", tip.Text)
        sComb3Set(cb, "")
        Assert.Equal({"", "x"}, Items(cb.Items))
        Assert.Equal("校務の登録がありませんでした", tip.Text)
        sComb1LSNSet(cb, "")
        ' Unlike the teacher lists, this list is expected to keep a second blank entry.
        Assert.Equal({"", "", "理"}, Items(cb.Items))
        '記録がなくても、使える状態に戻す
        gintTeach = 0 : gintLesson = 0
        sComb1Set(cb, "") : Assert.True(cb.Enabled)
        sComb3Set(cb, "") : Assert.True(cb.Enabled)
        sComb1LSNSet(cb, "") : Assert.True(cb.Enabled)
        Assert.Equal({""}, Items(cb.Items))
    End Sub

    <Fact>
    Public Sub NameAndDayCombos()
        Fresh()
        gintClass = 2 : ReDim Class_Renamed(2) : InitTbClass(Class_Renamed)
        Class_Renamed(1).strName = "1A" : Class_Renamed(2).strName = "1B"
        Dim cb = OnForm(New ComboBox)
        SCombSetTCR(cb, 1, 1)
        Assert.Equal({"1A", "1B"}, Items(cb.Items))
        Assert.Equal(1, cb.SelectedIndex)
        ' The test expects no selection, not an error, when 2 is passed with two names.
        SCombSetTCR(cb, 1, 2)
        Assert.Equal(-1, cb.SelectedIndex)
        ' Empty day names are left out, so only 月 and 水 are listed.
        Array.Clear(gstrDay, 0, gstrDay.Length) : gstrDay(1) = "月" : gstrDay(3) = "水"
        SCombSetDays(cb, "水")
        Assert.Equal({"月", "水"}, Items(cb.Items))
        Assert.Equal("水", cb.SelectedItem)
        SCombSetDays(cb, "金")
        Assert.Equal(-1, cb.SelectedIndex)
        ' Cleared again so that later tests see no day names.
        Array.Clear(gstrDay, 0, gstrDay.Length)
    End Sub

    <Fact>
    Public Sub GradeCombosShareOneOrder()
        Fresh()
        Dim cb = OnForm(New ComboBox)
        sComb2Set(cb, "中２年")
        ' The grade list is fixed: 20 entries, with 中２年 at 8 and ほか at 16.
        Assert.Equal(8, cb.SelectedIndex)
        Assert.Equal({20, 16}, {cb.Items.Count, cb.Items.IndexOf("ほか")})
        Assert.True(cb.Enabled)
        sComb2Set(cb, Nothing)
        ' Nothing selects entry 0, and an unknown grade such as xyz selects entry 1.
        Assert.Equal(0, cb.SelectedIndex)
        sComb2Set(cb, "xyz")
        Assert.Equal(1, cb.SelectedIndex)
        Dim col As New DataGridViewComboBoxColumn
        sComb2Set(col, "ほか")
        Assert.Equal(Items(cb.Items), Items(col.Items))
    End Sub

    <Fact>
    Public Sub TextIsSelected()
        Fresh()
        Dim tb = OnForm(New REMOVEcrlfTextBox With {.Text = "abc"})
        Text_Sel(tb)
        ' Text_Sel selects all of the text: start 0 and length 3 for abc.
        Assert.Equal({0, 3}, {tb.SelectionStart, tb.SelectionLength})
    End Sub

End Class
