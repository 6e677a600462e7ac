Option Strict On
Option Explicit On

Namespace My.Resources

    '画像は名前で ResourceManager から読む。どの名前も空白の画像 (Resources\blank.*)
    <Global.Microsoft.VisualBasic.HideModuleName()>
    Friend Module Resources

        Private resourceMan As Global.System.Resources.ResourceManager

        Friend ReadOnly Property ResourceManager() As Global.System.Resources.ResourceManager
            Get
                If resourceMan Is Nothing Then
                    resourceMan = New Global.System.Resources.ResourceManager("SolvaNex.Resources", GetType(Resources).Assembly)
                End If
                Return resourceMan
            End Get
        End Property

        Friend ReadOnly Property _2003point2() As System.Drawing.Icon
            Get
                Return CType(ResourceManager.GetObject("_2003point2"), System.Drawing.Icon)
            End Get
        End Property

        Friend ReadOnly Property _2004point3() As System.Drawing.Icon
            Get
                Return CType(ResourceManager.GetObject("_2004point3"), System.Drawing.Icon)
            End Get
        End Property
    End Module
End Namespace
