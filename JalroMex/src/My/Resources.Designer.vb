Option Strict On
Option Explicit On

Namespace My.Resources

    '画像・アイコンのリソース（空白の代替画像）
    <Global.Microsoft.VisualBasic.HideModuleNameAttribute()> _
    Friend Module Resources

        Private resourceMan As Global.System.Resources.ResourceManager

        Friend ReadOnly Property ResourceManager() As Global.System.Resources.ResourceManager
            Get
                If resourceMan Is Nothing Then
                    resourceMan = New Global.System.Resources.ResourceManager("JalroMex.Resources", GetType(Resources).Assembly)
                End If
                Return resourceMan
            End Get
        End Property

        Friend ReadOnly Property _2003point2() As Global.System.Drawing.Icon
            Get
                Return CType(ResourceManager.GetObject("_2003point2"), Global.System.Drawing.Icon)
            End Get
        End Property

        Friend ReadOnly Property _2004point3() As Global.System.Drawing.Icon
            Get
                Return CType(ResourceManager.GetObject("_2004point3"), Global.System.Drawing.Icon)
            End Get
        End Property
    End Module
End Namespace
