Namespace Controls.WizardControls
Public Class IpAddressControl

	Public Event IpAddressFieldOutOfRange(sender As Object, args As IpAddressFieldOutOfRangeEventArgs)
	Public Event IPAddressFieldChanged(sender As Object, args As EventArgs)

	''' <summary>
	''' Bounds are kept per box, not as whole addresses: box i is valid when m_MinimumAddress(i)
	''' &lt;= value &lt;= m_MaximumAddress(i).
	''' </summary>
	Private m_MinimumAddress() As Integer = {1, 0, 0, 0}
	Private m_MaximumAddress() As Integer = {223, 255, 255, 255}
	''' <summary>
	''' The four boxes in display order; filled by Initialize, so it is Nothing until then.
	''' </summary>
	Private m_ByteControls() As TextBox

	Public Property MinimumAddress() As String
		Get
			Return String.Format("{0}.{1}.{2}.{3}", m_MinimumAddress(0).ToString, m_MinimumAddress(1).ToString, m_MinimumAddress(2).ToString, m_MinimumAddress(3).ToString)
		End Get
		Set(value As String)
			Dim addressBytes() As Integer = Nothing
			' A bad string throws ArgumentException and leaves both bounds unchanged.
			If TryParseIpAddress(value, addressBytes) Then
				m_MinimumAddress = addressBytes
			Else
				Throw New ArgumentException
			End If
			For index As Integer = 0 To 3
				If m_MinimumAddress(index) >= m_MaximumAddress(index) Then m_MaximumAddress(index) = m_MinimumAddress(index)
			Next
			' Existing box text is clamped into the new bounds.
			EnsureFieldValueBounds()
		End Set
	End Property

	Public Property MaximumAddress() As String
		Get
			Return String.Format("{0}.{1}.{2}.{3}", m_MaximumAddress(0).ToString, m_MaximumAddress(1).ToString, m_MaximumAddress(2).ToString, m_MaximumAddress(3).ToString)
		End Get
		Set(value As String)
			Dim addressBytes() As Integer = Nothing
			If TryParseIpAddress(value, addressBytes) Then
				m_MaximumAddress = addressBytes
			Else
				Throw New ArgumentException
			End If
			' Mirror of the MinimumAddress rule: here the minimum is lowered to meet a smaller
			' maximum.
			For index As Integer = 0 To 3
				If m_MinimumAddress(index) >= m_MaximumAddress(index) Then m_MinimumAddress(index) = m_MaximumAddress(index)
			Next
			EnsureFieldValueBounds()
		End Set
	End Property

	Public Property IpAddress() As String
		Get
			Dim result As String = Nothing
			' Returns Nothing unless all four boxes hold in-range numbers; the text is joined as
			' typed.
			If IsValidIpAddress Then
				result = String.Format("{0}.{1}.{2}.{3}", m_FirstAddressByteTextBox.Text, m_SecondAddressByteTextBox.Text, m_ThirdAddressByteTextBox.Text, m_FourthAddressByteTextBox.Text)
			End If
			Return result
		End Get
		Set(value As String)
			' A null or empty value clears all boxes instead of throwing.
			If String.IsNullOrEmpty(value) Then
				For Each byteControl As TextBox In m_ByteControls
					byteControl.Text = String.Empty
				Next
			Else
				Dim addressBytes() As Integer = Nothing
				If TryParseIpAddress(value, addressBytes) Then
					' Out-of-bounds but well-formed input throws ArgumentOutOfRangeException;
					' malformed input throws ArgumentException. Each assignment below raises
					' TextChanged per box.
					If LieBetweenBounds(addressBytes) Then
						For byteIndex As Integer = 0 To 3
							m_ByteControls(byteIndex).Text = addressBytes(byteIndex).ToString(System.Globalization.CultureInfo.InvariantCulture)
						Next
					Else
						Throw New ArgumentOutOfRangeException("IpAddress")
					End If
				Else
					Throw New ArgumentException
				End If
			End If
		End Set
	End Property

	Public ReadOnly Property IsValidIpAddress() As Boolean
		Get
			Dim currentFieldValue As String
			Dim currentFieldAsInteger As Integer
			For index As Integer = 0 To 3
				currentFieldValue = m_ByteControls(index).Text
				' A box fails when it is empty, not an integer, or outside its own min/max entry.
				If String.IsNullOrEmpty(currentFieldValue) Then Return False
				If Not (Integer.TryParse(currentFieldValue, currentFieldAsInteger)) Then Return False
				If (currentFieldAsInteger < m_MinimumAddress(index)) OrElse (currentFieldAsInteger > m_MaximumAddress(index)) Then Return False
			Next
			Return True
		End Get
	End Property

	Public ReadOnly Property IsEmpty() As Boolean
		Get
			For index As Integer = 0 To 3
				If Not String.IsNullOrEmpty(m_ByteControls(index).Text) Then Return False
			Next
			Return True
		End Get
	End Property

	Public Sub New()

		' This call is required by the Windows Form Designer.
		Me.InitializeComponent()

		' Add any initialization after the InitializeComponent() call.
		Me.Initialize()

	End Sub

	Public Sub Initialize()
		' Index order here defines which bound applies to which box and the next/previous focus
		' order.
		Me.m_ByteControls = New TextBox() {m_FirstAddressByteTextBox, m_SecondAddressByteTextBox, m_ThirdAddressByteTextBox, m_FourthAddressByteTextBox}
	End Sub

	''' <summary>
	''' Clearing each box also runs the TextChanged handler for it.
	''' </summary>
	Public Overrides Sub ResetText()
		MyBase.ResetText()
		For Each byteControl As TextBox In m_ByteControls
			byteControl.ResetText()
		Next
	End Sub

	Private Function TryParseIpAddress(address As String, ByRef addressBytes() As Integer) As Boolean
		If String.IsNullOrEmpty(address) Then Return False
		Dim addressFields As String() = address.Split("."c)
		' Exactly four dot-separated parts: "192.168.1" or "1.2.3.4.5" returns False.
		If addressFields.Length <> 4 Then Return False
		Dim fieldValue As Integer = -1
		Dim addressValue(4) As Integer
		For index As Integer = 0 To 3
			fieldValue = -1
			If (Int32.TryParse(addressFields(index), fieldValue) AndAlso (fieldValue > -1) AndAlso (fieldValue < 256)) Then
				addressValue(index) = fieldValue
			Else
				Return False
			End If
		Next
		' addressBytes is only assigned on success; callers see Nothing otherwise.
		addressBytes = addressValue
		Return True
	End Function

	Private Sub EnsureFieldValueBounds()
		Dim currentFieldValue As Integer
		For index As Integer = 0 To 3
			' Empty and non-numeric boxes are left as they are; only numbers outside the bounds
			' are replaced with the nearest bound.
			If Not String.IsNullOrEmpty(m_ByteControls(index).Text) Then
				currentFieldValue = -1
				If Int32.TryParse(m_ByteControls(index).Text, currentFieldValue) Then
					If currentFieldValue < m_MinimumAddress(index) Then m_ByteControls(index).Text = m_MinimumAddress(index).ToString(System.Globalization.CultureInfo.InvariantCulture)
					If currentFieldValue > m_MaximumAddress(index) Then m_ByteControls(index).Text = m_MaximumAddress(index).ToString(System.Globalization.CultureInfo.InvariantCulture)
				End If
			End If
		Next
	End Sub

	Private Function LieBetweenBounds(valueBytes() As Integer) As Boolean
		For index As Integer = 0 To 3
			If (valueBytes(index) < m_MinimumAddress(index)) OrElse (valueBytes(index) > m_MaximumAddress(index)) Then
				Return False
			End If
		Next
		Return True
	End Function

	''' <summary>
	''' Returns {minimum, maximum} for the given box, found by reference in m_ByteControls.
	''' </summary>
	Private Function GetValueRange(byteControl As TextBox) As Integer()
		Dim valueRange(2) As Integer
		For index As Integer = 0 To m_ByteControls.Length - 1
			If m_ByteControls(index).Equals(byteControl) Then valueRange = {m_MinimumAddress(index), m_MaximumAddress(index)}
		Next
		Return valueRange
	End Function

	Private Sub SetFocusToNextByteControl(byteControl As TextBox, doSelect As Boolean)
		Dim nextControl As TextBox = Me.GetNextByteControl(byteControl)
		If nextControl IsNot Nothing Then
			If doSelect Then
				Me.SetFocusAndSelectAll(nextControl)
			Else
				Me.SetFocusAndPositionAtStart(nextControl)
			End If
		End If
	End Sub

	Private Sub SetFocusToPreviousByteControl(byteControl As TextBox, doSelect As Boolean)
		Dim previousControl As TextBox = Me.GetPreviousByteControl(byteControl)
		If previousControl IsNot Nothing Then
			If doSelect Then
				Me.SetFocusAndSelectAll(previousControl)
			Else
				Me.SetFocusAndPositionAtEnd(previousControl)
			End If
		End If
	End Sub

	''' <summary>
	''' Backspace at the start of a box continues deleting at the end of the previous box, leaving
	''' the caret there.
	''' </summary>
	Private Sub SetFocusToPreviousByteControlAndDeleteLastCharacter(byteControl As TextBox)
		Dim previousControl As TextBox = Me.GetPreviousByteControl(byteControl)
		If previousControl IsNot Nothing Then
			SetFocusAndPositionAtEnd(previousControl)
			With previousControl
				If .TextLength > 0 Then
					Dim newValue As String = .Text.Substring(0, (.TextLength - 1))
					.Text = newValue
					.SelectionStart = .TextLength
				End If
			End With
		End If
	End Sub

	''' <summary>
	''' Returns Nothing for the fourth box or a control not in the list, so focus then stays put.
	''' </summary>
	Private Function GetNextByteControl(byteControl As TextBox) As TextBox
		Dim nextByteControl As TextBox = Nothing
		For index As Integer = 0 To m_ByteControls.Length - 2
			If m_ByteControls(index).Equals(byteControl) Then nextByteControl = m_ByteControls(index + 1)
		Next
		Return nextByteControl
	End Function

	Private Function GetPreviousByteControl(byteControl As TextBox) As TextBox
		Dim previousByteControl As TextBox = Nothing
		For index As Integer = 1 To m_ByteControls.Length - 1
			If m_ByteControls(index).Equals(byteControl) Then previousByteControl = m_ByteControls(index - 1)
		Next
		Return previousByteControl
	End Function

	Private Sub SetFocusAndSelectAll(byteControl As TextBox)
		With byteControl
			.Focus()
			.SelectionStart = 0
			.SelectionLength = .TextLength
		End With
	End Sub

	Private Sub SetFocusAndPositionAtStart(byteControl As TextBox)
		With byteControl
			.Focus()
			.SelectionStart = 0
			.SelectionLength = 0
		End With
	End Sub

	Private Sub SetFocusAndPositionAtEnd(byteControl As TextBox)
		With byteControl
			.Focus()
			.SelectionStart = .TextLength
			.SelectionLength = 0
		End With
	End Sub

	Private Sub m_AddressByteTextBox_KeyDown(sender As Object, e As KeyEventArgs) Handles m_FirstAddressByteTextBox.KeyDown, m_SecondAddressByteTextBox.KeyDown, m_ThirdAddressByteTextBox.KeyDown, m_FourthAddressByteTextBox.KeyDown
		If TypeOf sender Is TextBox Then
			Dim keyPressedControl As TextBox = DirectCast(sender, TextBox)
			With keyPressedControl
				' Ctrl+Right/Down always jumps and selects the next box; plain Right/Down jumps
				' only when the caret is at the end with no selection, otherwise the box moves the
				' caret normally.
				If (e.KeyCode = Keys.Right Or e.KeyCode = Keys.Down) Then
					If e.Control Then
						Me.SetFocusToNextByteControl(keyPressedControl, True)
						e.SuppressKeyPress = True
					Else
						If (.SelectionStart = .TextLength) AndAlso (.SelectionLength = 0) Then Me.SetFocusToNextByteControl(keyPressedControl, False) : e.SuppressKeyPress = True
					End If
				ElseIf (e.KeyCode = Keys.Left Or e.KeyCode = Keys.Up) Then
					If e.Control Then
						Me.SetFocusToPreviousByteControl(keyPressedControl, True)
						e.SuppressKeyPress = True
					Else
						If (.SelectionStart = 0) AndAlso (.SelectionLength = 0) Then SetFocusToPreviousByteControl(keyPressedControl, False) : e.SuppressKeyPress = True
					End If
				ElseIf (e.KeyCode = Keys.Back) Then
					' Backspace jumps back when the box is empty or the caret is at its start;
					' otherwise it deletes inside this box.
					If (.TextLength = 0) OrElse ((.SelectionStart = 0) AndAlso (.SelectionLength = 0)) Then Me.SetFocusToPreviousByteControlAndDeleteLastCharacter(keyPressedControl) : e.SuppressKeyPress = True
				ElseIf (e.KeyCode = Keys.Home) Then
					' Home and End address the whole control: first box start and fourth box end.
					Me.SetFocusAndPositionAtStart(m_FirstAddressByteTextBox)
					e.SuppressKeyPress = True
				ElseIf (e.KeyCode = Keys.End) Then
					Me.SetFocusAndPositionAtEnd(m_FourthAddressByteTextBox)
					e.SuppressKeyPress = True
				ElseIf (e.KeyCode = Keys.OemPeriod) Or (e.KeyCode = Keys.Decimal) Or (e.KeyCode = Keys.Space) Then
					' Period, keypad decimal or space act as a separator, but only after at least
					' one character has been typed before the caret.
					If (.TextLength > 0) AndAlso (.SelectionStart > 0) AndAlso (.SelectionLength = 0) Then Me.SetFocusToNextByteControl(keyPressedControl, True) : e.SuppressKeyPress = True
				End If
			End With
		End If
	End Sub

	Private Sub m_AddressByteTextBox_KeyPress(sender As Object, e As KeyPressEventArgs) Handles m_FirstAddressByteTextBox.KeyPress, m_SecondAddressByteTextBox.KeyPress, m_ThirdAddressByteTextBox.KeyPress, m_FourthAddressByteTextBox.KeyPress
		Dim isAuthorizedKey As Boolean = False
		' Digits and control characters (Backspace, Ctrl shortcuts) pass; everything else is
		' dropped. Char.IsDigit also admits non-ASCII digits, which Integer.TryParse rejects, so
		' TextChanged then clears the box.
		If (Char.IsDigit(e.KeyChar) OrElse Char.IsControl(e.KeyChar)) Then isAuthorizedKey = True
		If Not isAuthorizedKey Then e.Handled = True
	End Sub

	Private Sub m_AddressByteTextBox_TextChanged(sender As Object, e As EventArgs) Handles m_FirstAddressByteTextBox.TextChanged, m_SecondAddressByteTextBox.TextChanged, m_ThirdAddressByteTextBox.TextChanged, m_FourthAddressByteTextBox.TextChanged
		If TypeOf sender Is TextBox Then
			Dim triggeredControl As TextBox = DirectCast(sender, TextBox)
			Dim valueRange() As Integer = Me.GetValueRange(triggeredControl)
			Dim minimumValue As Integer = valueRange(0)
			Dim maximumValue As Integer = valueRange(1)
			With triggeredControl
				If Not (String.IsNullOrEmpty(.Text)) Then
					Dim currentFieldValue As Integer = -1
					' Text that does not parse, such as pasted letters, empties the box.
					If Not Integer.TryParse(.Text, currentFieldValue) Then
						triggeredControl.Text = String.Empty
					Else
						' Clamping changes Text, which runs this handler again for the clamped
						' value, so IPAddressFieldChanged is raised for both passes.
						If currentFieldValue > maximumValue Then
							.Text = maximumValue.ToString(System.Globalization.CultureInfo.InvariantCulture)
							.SelectionStart = 0
							RaiseEvent IpAddressFieldOutOfRange(Me, New IpAddressFieldOutOfRangeEventArgs(currentFieldValue, valueRange))
						ElseIf currentFieldValue < minimumValue Then
							.Text = minimumValue.ToString(System.Globalization.CultureInfo.InvariantCulture)
							.SelectionStart = 0
							RaiseEvent IpAddressFieldOutOfRange(Me, New IpAddressFieldOutOfRangeEventArgs(currentFieldValue, valueRange))
						Else
							' Rewrites the number in canonical form and keeps the caret on the
							' same digit. Example: "007" with caret at 3 becomes "7"; difference 2
							' < 3, so caret goes to 1. For "05" with caret at 1, difference 1 is
							' not < 1, so caret goes to 0.
							Dim previousTextLength As Integer = .TextLength
							Dim previousSelectionStart As Integer = .SelectionStart
							.Text = currentFieldValue.ToString(System.Globalization.CultureInfo.InvariantCulture)
							Dim difference As Integer = previousTextLength - .TextLength
							If (difference < previousSelectionStart) Then
								.SelectionStart = (previousSelectionStart - difference)
							Else
								.SelectionStart = 0
							End If
						End If
					End If
					' Auto-advances once a focused box is full and the caret sits at its end, so
					' typing continues in the next box.
					If .Focused AndAlso (.SelectionStart = .TextLength) AndAlso (.TextLength = .MaxLength) Then
						Me.SetFocusToNextByteControl(triggeredControl, False)
					End If
				End If
			End With
			RaiseEvent IPAddressFieldChanged(Me, New EventArgs)
		End If
	End Sub

	Private Sub IpAddressControl_EnabledChanged(sender As Object, e As EventArgs) Handles Me.EnabledChanged
		' Only the background changes; the boxes follow Enabled themselves.
		If Me.Enabled Then 'Control is not read-only.
			Me.BackColor = System.Drawing.SystemColors.Window
		Else                'Control is read-only. 
			Me.BackColor = System.Drawing.SystemColors.Control
		End If
	End Sub

End Class
End Namespace
