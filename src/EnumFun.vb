''' <summary>
''' One yes/no enum per window.open feature, nested in OpenWindows, each with yes = 0 and no = 1.
''' </summary>
Public Class EnumFun
    Public Class OpenWindows
        ''' <summary>
        ''' ScriptTool.OpenPageInWindows writes these members with ToString, so the member names,
        ''' not the numbers, become the feature text; renaming a member changes the emitted script.
        ''' </summary>
        Public Enum WindowOpenResizable
            'windows 是否可變動大小
            yes = 0
            no = 1
        End Enum
        Public Enum WindowOpenScrollBars
            'windows 畫面可捲動
            yes = 0
            no = 1
        End Enum
        Public Enum WindowOpenMenuBar
            'windows 功能表
            yes = 0
            no = 1
        End Enum
        Public Enum WindowOpenToolBar
            '工具列
            yes = 0
            no = 1
        End Enum
        Public Enum WindowOpenStatus
            '狀態列
            yes = 0
            no = 1
        End Enum
        Public Enum WindowOpenDirectories
            '連結列
            yes = 0
            no = 1
        End Enum
        Public Enum WindowOpenLocation
            '位址列 
            yes = 0
            no = 1
        End Enum
    End Class
End Class
