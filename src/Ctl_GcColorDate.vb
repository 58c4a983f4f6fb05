''' <summary>
''' 日付入力（フォーカスのある間、背景色が変わる）。Text は日付の 'yyyyMMdd'、未入力は ""
''' </summary>
Public Class Ctl_GcColorDate
    Inherits GrapeCity.Win.Editors.GcDate

    ''' <summary>入力できる最小日付（'yyyy/MM/dd'）</summary>
    Public Property orgMinValue As String = ""
    ''' <summary>入力できる最大日付（'yyyy/MM/dd'）</summary>
    Public Property orgMaxValue As String = ""
    ''' <summary>不正な値の扱い</summary>
    Public Property orgInvalidValueAction As GrapeCity.Win.Editors.ValueProcessOption

    Public Sub New(ByVal container As System.ComponentModel.IContainer)
        MyBase.New(container)
        SetFocusColor(Me)
    End Sub

    ''' <summary>
    ''' 日付の 'yyyyMMdd'（未入力は ""）。設定も 'yyyyMMdd' か "" で行う
    ''' </summary>
    Public Shadows Property Text As String
        Get
            ' Value is nullable, so no date gives "", and the format drops any time of day.
            If Me.Value.HasValue Then
                Return Me.Value.Value.ToString("yyyyMMdd", Globalization.CultureInfo.InvariantCulture)
            End If
            Return ""
        End Get
        Set(ByVal value As String)
            ' In VB a Nothing string equals "", so assigning Nothing also clears the date.
            If value = "" Then
                Me.Value = Nothing
            Else
                ' Only exactly yyyyMMdd text parses; any other shape, such as a slashed date,
                ' throws FormatException to the code that set Text.
                Me.Value = Date.ParseExact(value, "yyyyMMdd", Globalization.CultureInfo.InvariantCulture)
            End If
        End Set
    End Property

End Class
