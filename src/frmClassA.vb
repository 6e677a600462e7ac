Partial Public Class frmClassA
    Private Shared _instance As frmClassA

    Public Shared ReadOnly Property Instance() As frmClassA
        Get
            If _instance Is Nothing OrElse _instance.IsDisposed Then _instance = New frmClassA()
            Return _instance
        End Get
    End Property

    'クラスごとの絵 (添字はクラス番号、0 は使わない)
    Public Picture1 As New List(Of PictureBox)

    Public Sub New()
        InitializeComponent()
        MdiParent = mdi2020.Instance
        ' Builds the pictures right away, before the window is first shown.
        frmClassA_Paint(Me)
    End Sub

    'クラスの数だけ絵を用意して描き直す
    Public Sub frmClassA_Paint(ByVal sender As Object)
        Dim i As Integer
        ' Grows the list to gintClass + 1 pictures so that the list index equals the class number.
        ' Pictures are never removed, so any surplus ones are only hidden.
        Do While Picture1.Count <= gintClass
            Dim pic As New PictureBox With {.Size = New Size(120, 40), .BorderStyle = BorderStyle.FixedSingle}
            AddHandler pic.Paint, AddressOf Picture1_Paint
            Picture1.Add(pic)
            Panel1.Controls.Add(pic)
        Loop
        For i = 0 To Picture1.Count - 1
            Picture1(i).Visible = (i >= 1 AndAlso i <= gintClass)
            Picture1(i).Invalidate()
        Next i
    End Sub

    Private Sub Picture1_Paint(ByVal sender As Object, ByVal e As PaintEventArgs)
        ' The class number is the picture's position in the list.
        Dim c As Integer = Picture1.IndexOf(CType(sender, PictureBox))
        If c < 1 OrElse c > gintClass Then Exit Sub
        ' The current class gets a yellow background.
        e.Graphics.Clear(If(c = gcurPoint, Color.LightYellow, Color.White))
        ' lngColor holds an OLE colour. The brush is disposed once the name is drawn.
        Using br As New SolidBrush(ColorTranslator.FromOle(Class_Renamed(c).lngColor))
            e.Graphics.DrawString(Trim(Class_Renamed(c).strName), Font, br, 2, 2)
        End Using
    End Sub

    '_Command3_1 は一つ前のクラス、_Command3_0 は一つ後のクラスへ
    Public Sub Command3_Click(ByVal sender As Object, ByVal e As EventArgs) Handles _Command3_0.Click, _Command3_1.Click
        ' Clamped to 1..gintClass. E.g. moving back from class 1 gives 0, which Math.Max lifts to
        ' 1. With no classes the result is still 1.
        gcurPoint = Math.Max(Math.Min(gcurPoint + If(sender Is _Command3_1, -1, 1), gintClass), 1)
        frmClassA_Paint(Me)
    End Sub

End Class
