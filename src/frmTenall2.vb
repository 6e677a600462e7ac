Partial Public Class frmTenall2
    Private Shared _instance As frmTenall2

    Public Shared ReadOnly Property Instance() As frmTenall2
        Get
            If _instance Is Nothing OrElse _instance.IsDisposed Then _instance = New frmTenall2()
            Return _instance
        End Get
    End Property

    Public Sub New()
        InitializeComponent()
        MdiParent = mdi2020.Instance
    End Sub

    ''' <summary>
    ''' Holds class numbers, with position 0 first, and gives one grid row per entry.
    ''' </summary>
    Protected intNarabi() As Integer    '表に出すクラスの順

    '行の順: クラス番号の順
    Public Overridable Sub sNarabiSET()
        Dim c As Integer
        ' With gintClass 0 this makes an empty array, so the grid gets no rows.
        ReDim intNarabi(gintClass - 1)
        For c = 1 To gintClass
            intNarabi(c - 1) = c
        Next c
    End Sub

    '列: 曜日×時限
    Public Sub ReDesigner()
        ' The column index is (d - 1) * gintHour + h - 1. E.g. with 6 hours, day 2 hour 1 is
        ' column 6.
        Dim d As Integer, h As Integer
        Grid1.Columns.Clear()
        For d = 1 To gintDay
            For h = 1 To gintHour
                Grid1.Columns.Add("D" & d & "H" & h, gstrDay(d) & h)
            Next h
        Next d
    End Sub

    'クラスごとの曜日×時限の表に、置いた授業の科目名 (選択授業はその名前) を書く
    Public Sub frmTenall2_Paint(ByVal sender As Object)
        Dim n As Integer, d As Integer, h As Integer, k As Integer, r As Integer, c As Integer
        Dim s As String
        ' The order is built only when it is missing. The columns are rebuilt only when their
        ' count no longer equals gintDay × gintHour.
        If intNarabi Is Nothing Then sNarabiSET()
        If Grid1.Columns.Count <> gintDay * gintHour Then ReDesigner()
        Grid1.Rows.Clear()
        For n = 0 To intNarabi.Length - 1
            c = intNarabi(n)
            r = Grid1.Rows.Add()
            Grid1.Rows(r).HeaderCell.Value = Trim(Class_Renamed(c).strName)
            ' Classes without an InClass2020 entry keep their name row with empty cells.
            If c >= InClass2020.Length Then Continue For
            For d = 1 To gintDay
                For h = 1 To gintHour
                    s = ""
                    With InClass2020(c).DDHH(d)(h)
                        ' Several lessons in one cell are joined with 、.
                        For k = 1 To .IntNumZero
                            If s <> "" Then s &= "、"
                            ' intHOPT below 29 marks an ordinary JUGYO lesson, shown by its lesson
                            ' name. Otherwise intNum indexes Sentaku, and the elective's own name
                            ' is shown.
                            If .IntNKJH_AR(k).intHOPT < 29 Then
                                s &= Trim(Lesson(JUGYO(.IntNKJH_AR(k).intNum).CRLT(0).intL).strName)
                            Else
                                s &= Trim(Sentaku(.IntNKJH_AR(k).intNum).strName)
                            End If
                        Next k
                    End With
                    Grid1.Rows(r).Cells((d - 1) * gintHour + h - 1).Value = s
                Next h
            Next d
        Next n
        Grid1.AutoResizeRowHeadersWidth(DataGridViewRowHeadersWidthSizeMode.AutoSizeToAllHeaders)
    End Sub

    Private Sub frmTenall2_Load(ByVal sender As Object, ByVal e As EventArgs) Handles Me.Load
        ' Load always rebuilds the order, so any order set before opening is replaced.
        sNarabiSET()
        ReDesigner()
        frmTenall2_Paint(Me)
    End Sub

End Class
