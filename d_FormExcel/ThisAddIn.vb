Imports Microsoft.Office.Interop

''' <summary>
''' アドインの起動処理。Excel から Application を受け取り、起動時に welsaVan を初期化して Ribbon を渡す。
''' </summary>
Public Class ThisAddIn

    Public Property Application As Excel.Application

    Public Sub New(ByVal application As Excel.Application)
        Me.Application = application
    End Sub

    '機能：アドイン起動時処理
    Public Sub ThisAddIn_Startup()
        Globals.ThisAddIn = Me
        welsaVan.Utility.GetInstance.Initialize(welsaVan.Utility.APPNAME_EXCEL)
    End Sub

    '機能：リボンの作成
    Public Function CreateRibbonExtensibilityObject() As Microsoft.Office.Core.IRibbonExtensibility
        Return New Ribbon
    End Function

End Class

''' <summary>アドイン全体から起動中の ThisAddIn を参照する。</summary>
Friend NotInheritable Class Globals
    Friend Shared Property ThisAddIn As ThisAddIn
End Class
