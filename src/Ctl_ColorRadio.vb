''' <summary>
''' ラジオボタン（フォーカスのある間、背景色が変わる）
''' </summary>
Public Class Ctl_ColorRadio
    Inherits RadioButton

    ''' <summary>
    ''' This registers the focus-color Enter/Leave handlers once per instance.
    ''' </summary>
    Public Sub New()
        SetFocusColor(Me)
    End Sub

End Class
