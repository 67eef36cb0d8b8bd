Option Strict On
Option Explicit On

Namespace My.Resources

    ''' <summary>
    ''' The add-in's resources: the welsaVan icon, embedded as d_FormWord.welsaVan.ico.
    ''' </summary>
    <Global.Microsoft.VisualBasic.HideModuleNameAttribute()> _
    Friend Module Resources

        Friend ReadOnly Property welsaVan() As Global.System.Drawing.Icon
            Get
                Return New Global.System.Drawing.Icon(GetType(Resources).Assembly.GetManifestResourceStream("d_FormWord.welsaVan.ico"))
            End Get
        End Property
    End Module
End Namespace
