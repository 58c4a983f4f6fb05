''' <summary>
''' チェックボックス（フォーカスのある間、背景色が変わる）
''' </summary>
Public Class Ctl_ColorCheck
    Inherits CheckBox

    ''' <summary>
    ''' This registers the focus-color Enter/Leave handlers once per instance.
    ''' </summary>
    Public Sub New()
        SetFocusColor(Me)
    End Sub

End Class
