' Stand-in for the commercial GrapeCity.Win.Editors input controls (GcTextBox, GcDate, GcComboBox,
' GcShortcut) on plain Windows Forms, written from this program's callers (the two screens'
' designers and src/CtlDef, Ctl_Gc*). The text box keeps to its Format characters and counts
' MaxLength in bytes when asked; the date box holds a date; the combo holds items with Text and
' Tag; GcShortcut runs an action for a key. Settings that only change the look just hold their value.

Namespace GrapeCity.Win.Editors

    Public Enum CrLfMode
        NoControl = 0
        Filter = 1
        Cut = 2
    End Enum

    Public Enum TabCharMode
        NoControl = 0
        Filter = 1
        Cut = 2
    End Enum

    Public Enum FlatStyleEx
        Standard = 0
        Flat = 1
        Popup = 2
    End Enum

    Public Enum EllipsisMode
        None = 0
        EllipsisEnd = 1
    End Enum

    Public Enum HighlightText
        None = 0
        All = 1
    End Enum

    Public Enum ValueProcessOption
        Keep = 0
        Clear = 1
        Restore = 2
    End Enum

    ''' <summary>Which spaces the user may type: half-width (Narrow), full-width (Wide)</summary>
    Public Enum AllowSpace
        None = 0
        Narrow = 1
        Wide = 2
        Both = 3
    End Enum

    Public Enum LengthUnit
        [Char] = 0
        [Byte] = 1
    End Enum

    Public Class DropDown
        Public Property AllowDrop As Boolean = True
        Public Property AllowResize As Boolean = True
    End Class

    Public Class Spin
        Public Property AllowSpin As Boolean = True
    End Class

    Public Class ListHeaderPane
        Public Property Visible As Boolean = True
    End Class

    ''' <summary>
    ''' Text box. The user can type only the characters of Format ("A" A-Z, "a" a-z, "9" digits,
    ''' "#" digits and + - . ,; empty allows all) and the spaces of AllowSpace, and no more than
    ''' MaxLength, counted in bytes (a full-width character is two) when MaxLengthUnit is Byte.
    ''' </summary>
    Public Class GcTextBox
        Inherits TextBox
        Implements ISupportInitialize

        Public Property AcceptsCrLf As CrLfMode
        Public Property AcceptsTabChar As TabCharMode
        Public Property AllowSpace As AllowSpace = AllowSpace.Both
        Public Property Ellipsis As EllipsisMode
        Public Property FlatStyle As FlatStyleEx
        Public Property Format As String = ""
        Public Property MaxLengthUnit As LengthUnit
        ''' <summary>True: all text is selected when the box is entered</summary>
        Public Property HighlightText As Boolean
        Public ReadOnly Property DropDown As New DropDown

        Public Sub New()
        End Sub

        Public Sub New(ByVal container As IContainer)
            container.Add(Me)
        End Sub

        Public Property ContentAlignment As ContentAlignment
            Get
                Select Case TextAlign
                    Case HorizontalAlignment.Right : Return Drawing.ContentAlignment.MiddleRight
                    Case HorizontalAlignment.Center : Return Drawing.ContentAlignment.MiddleCenter
                    Case Else : Return Drawing.ContentAlignment.MiddleLeft
                End Select
            End Get
            Set(ByVal value As ContentAlignment)
                Select Case value
                    Case Drawing.ContentAlignment.TopRight, Drawing.ContentAlignment.MiddleRight, Drawing.ContentAlignment.BottomRight
                        TextAlign = HorizontalAlignment.Right
                    Case Drawing.ContentAlignment.TopCenter, Drawing.ContentAlignment.MiddleCenter, Drawing.ContentAlignment.BottomCenter
                        TextAlign = HorizontalAlignment.Center
                    Case Else
                        TextAlign = HorizontalAlignment.Left
                End Select
            End Set
        End Property

        ''' <summary>Bytes of a text: one for ASCII and half-width katakana, two for any other character</summary>
        Public Shared Function ByteCount(ByVal text As String) As Integer
            Return text.Sum(Function(ch) If(AscW(ch) < &H80 OrElse (AscW(ch) >= &HFF61 AndAlso AscW(ch) <= &HFF9F), 1, 2))
        End Function

        Private Function IsAllowed(ByVal ch As Char) As Boolean
            If ch = " "c Then Return AllowSpace = AllowSpace.Narrow OrElse AllowSpace = AllowSpace.Both
            If ch = "　"c Then Return AllowSpace = AllowSpace.Wide OrElse AllowSpace = AllowSpace.Both
            If Format = "" Then Return True
            Return (Format.Contains("A") AndAlso ch >= "A"c AndAlso ch <= "Z"c) OrElse
                   (Format.Contains("a") AndAlso ch >= "a"c AndAlso ch <= "z"c) OrElse
                   (Format.Contains("9") AndAlso Char.IsDigit(ch) AndAlso AscW(ch) < &H80) OrElse
                   (Format.Contains("#") AndAlso "0123456789+-.,".Contains(ch)) OrElse
                   (Format.Contains("/") AndAlso ch = "/"c)
        End Function

        Protected Overrides Sub OnKeyPress(ByVal e As KeyPressEventArgs)
            If Not Char.IsControl(e.KeyChar) Then
                Dim strNew As String = Text.Remove(SelectionStart, SelectionLength).Insert(SelectionStart, e.KeyChar)
                If Not IsAllowed(e.KeyChar) OrElse
                   (MaxLengthUnit = LengthUnit.Byte AndAlso ByteCount(strNew) > MaxLength) Then
                    e.Handled = True
                End If
            End If
            MyBase.OnKeyPress(e)
        End Sub

        Protected Overrides Sub OnEnter(ByVal e As EventArgs)
            MyBase.OnEnter(e)
            If HighlightText Then SelectAll()
        End Sub

        Public Sub BeginInit() Implements ISupportInitialize.BeginInit
        End Sub

        Public Sub EndInit() Implements ISupportInitialize.EndInit
        End Sub
    End Class

    ''' <summary>
    ''' Date box. Value is the date or Nothing when empty, shown as yyyy/MM/dd. The user types digits
    ''' and "/" (yyyyMMdd or yyyy/MM/dd); a typed date that isn't one is put back to Value when the
    ''' box is left.
    ''' </summary>
    Public Class GcDate
        Inherits GcTextBox

        Private Shared ReadOnly s_Formats() As String = {"yyyyMMdd", "yyyy/MM/dd", "yyyy/M/d"}
        Private m_Value As Date?
        Private m_HighlightText As HighlightText
        Public Property PromptChar As Char = "_"c
        Public ReadOnly Property Spin As New Spin

        Public Sub New()
            Format = "9/"
            MaxLength = 10
            AllowSpace = AllowSpace.None
        End Sub

        Public Sub New(ByVal container As IContainer)
            Me.New()
            container.Add(Me)
        End Sub

        Public Property Value As Date?
            Get
                Return m_Value
            End Get
            Set(ByVal value As Date?)
                MyBase.Text = If(value.HasValue, value.Value.ToString("yyyy/MM/dd", Globalization.CultureInfo.InvariantCulture), "")
                m_Value = value
            End Set
        End Property

        Public Shadows Property HighlightText As HighlightText
            Get
                Return m_HighlightText
            End Get
            Set(ByVal value As HighlightText)
                m_HighlightText = value
                MyBase.HighlightText = (value = HighlightText.All)
            End Set
        End Property

        Private Function TryParse(ByRef PO_Date As Date?) As Boolean
            Dim d As Date
            If MyBase.Text.Trim = "" Then
                PO_Date = Nothing
            ElseIf Date.TryParseExact(MyBase.Text.Trim, s_Formats, Globalization.CultureInfo.InvariantCulture, Globalization.DateTimeStyles.None, d) Then
                PO_Date = d
            Else
                Return False
            End If
            Return True
        End Function

        Protected Overrides Sub OnTextChanged(ByVal e As EventArgs)
            Dim d As Date?
            If TryParse(d) Then m_Value = d
            MyBase.OnTextChanged(e)
        End Sub

        Protected Overrides Sub OnValidating(ByVal e As CancelEventArgs)
            Dim d As Date?
            If Not TryParse(d) Then Value = m_Value
            MyBase.OnValidating(e)
        End Sub
    End Class

    ''' <summary>An item of GcComboBox: the text shown and a value of the caller's.</summary>
    Public Class ListItem
        Public Property Text As String
        Public Property Tag As Object

        Public Sub New(ByVal text As String, ByVal tag As Object)
            Me.Text = text
            Me.Tag = tag
        End Sub

        Public Overrides Function ToString() As String
            Return Text
        End Function
    End Class

    ''' <summary>Combo box whose Items are ListItems; SelectedItem is the chosen one.</summary>
    Public Class GcComboBox
        Inherits ComboBox
        Implements ISupportInitialize

        Public Property AcceptsCrLf As CrLfMode
        Public Property ContentAlignment As ContentAlignment
        Public Shadows Property FlatStyle As FlatStyleEx
        Public Shadows ReadOnly Property DropDown As New DropDown
        Public ReadOnly Property ListHeaderPane As New ListHeaderPane

        Public Sub New()
        End Sub

        Public Sub New(ByVal container As IContainer)
            container.Add(Me)
        End Sub

        Public Shadows Property SelectedItem As ListItem
            Get
                Return TryCast(MyBase.SelectedItem, ListItem)
            End Get
            Set(ByVal value As ListItem)
                MyBase.SelectedItem = value
            End Set
        End Property

        Public Sub BeginInit() Implements ISupportInitialize.BeginInit
        End Sub

        Public Sub EndInit() Implements ISupportInitialize.EndInit
        End Sub
    End Class

    ''' <summary>
    ''' Runs an action when a key is pressed in a control it was set on. When the action answers True
    ''' the key is taken from the control; False leaves it to the control. Keys not set (function
    ''' keys too) always pass on.
    ''' </summary>
    Public Class GcShortcut
        Inherits Component

        Private ReadOnly m_Actions As New Dictionary(Of Control, Dictionary(Of Keys, Func(Of Control, Boolean)))

        Public Sub New()
        End Sub

        Public Sub New(ByVal container As IContainer)
            container.Add(Me)
        End Sub

        ''' <summary>Sets the action run when keyData (a key with its Shift/Ctrl/Alt) is pressed in control.</summary>
        Public Sub SetShortcut(ByVal control As Control, ByVal keyData As Keys, ByVal action As Func(Of Control, Boolean))
            If Not m_Actions.ContainsKey(control) Then
                m_Actions(control) = New Dictionary(Of Keys, Func(Of Control, Boolean))
                AddHandler control.KeyDown, AddressOf Control_KeyDown
            End If
            m_Actions(control)(keyData) = action
        End Sub

        Private Sub Control_KeyDown(ByVal sender As Object, ByVal e As KeyEventArgs)
            Dim action As Func(Of Control, Boolean) = Nothing
            If e.Handled OrElse Not m_Actions(CType(sender, Control)).TryGetValue(e.KeyData, action) Then Exit Sub
            If action(CType(sender, Control)) Then
                e.Handled = True
                e.SuppressKeyPress = True
            End If
        End Sub
    End Class

End Namespace
