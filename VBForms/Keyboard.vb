''' <summary>
''' On-screen keyboard, the text counterpart of NumPad: the keys type into txtScreen, BACK removes the
''' last character, SPACE adds a blank, ENTER closes with DialogResult.OK. Callers read txtScreen.
''' </summary>
Public Class Keyboard
    Inherits System.Windows.Forms.Form

    ''' <summary>
    ''' The single text box every key writes into; callers read its Text after the dialog closes.
    ''' </summary>
    Friend WithEvents txtScreen As TextBox
    ''' <summary>
    ''' Both key dimensions are 60, so the ten-key number row sets the widths: the text box is 10 ×
    ''' 60 = 600 wide.
    ''' </summary>
    Private Const ButtonWidth As Integer = 60
    Private Const ButtonHeight As Integer = 60
    ''' <summary>
    ''' Each string is one row of keys, one button per character, and the row's index sets its
    ''' indent.
    ''' </summary>
    Private ReadOnly KeyRows() As String = {"1234567890", "QWERTYUIOP", "ASDFGHJKL", "ZXCVBNM"}

    Public Sub New()
        txtScreen = New TextBox()
        txtScreen.Font = New Font("Arial", 20, FontStyle.Bold)
        txtScreen.Location = New Point(20, 20)
        txtScreen.Width = ButtonWidth * 10
        Controls.Add(txtScreen)

        ' The rows go at 80, 140, 200 and 260, and the bottom row at 320.
        Dim VPosition As Integer = 80
        For Each KeyRow As String In KeyRows
            ' Each row is shifted right by half a key more than the one above it.
            Dim HPosition As Integer = 20 + (ButtonWidth \ 2) * Array.IndexOf(KeyRows, KeyRow)
            For Each KeyChar As Char In KeyRow
                AddKey(KeyChar.ToString, HPosition, VPosition, ButtonWidth)
                HPosition += ButtonWidth
            Next
            VPosition += ButtonHeight
        Next
        ' The bottom row spans 2 + 5 + 3 = 10 key widths, matching the number row: BACK covers
        ' 20–140, SPACE 140–440 and ENTER 440–620.
        AddKey("BACK", 20, VPosition, ButtonWidth * 2)
        AddKey("SPACE", 20 + ButtonWidth * 2, VPosition, ButtonWidth * 5)
        AddKey("ENTER", 20 + ButtonWidth * 7, VPosition, ButtonWidth * 3)

        ' 600 + 40 gives a 20-pixel margin on each side; the height is 320 + 60 + 20 = 400.
        ClientSize = New Size(ButtonWidth * 10 + 40, VPosition + ButtonHeight + 20)
        FormBorderStyle = FormBorderStyle.FixedDialog
        StartPosition = FormStartPosition.CenterScreen
        Text = "Keyboard"
        Name = "Keyboard"
    End Sub

    ''' <summary>
    ''' With MaskCharacters the typed text shows as password characters.
    ''' </summary>
    Public Sub New(MaskCharacters As Boolean)
        ' Me.New builds txtScreen and all the keys first, so txtScreen exists before the masking
        ' flag is set.
        Me.New()
        txtScreen.UseSystemPasswordChar = MaskCharacters
    End Sub

    Private Sub AddKey(Caption As String, HPosition As Integer, VPosition As Integer, Width As Integer)
        Dim Key As New Button()
        Key.TextAlign = ContentAlignment.MiddleCenter
        Key.Font = New Font("Arial", 14, FontStyle.Bold)
        Key.Size = New Size(Width, ButtonHeight)
        Key.FlatStyle = FlatStyle.Flat
        Key.BackColor = Color.AntiqueWhite
        Key.Location = New Point(HPosition, VPosition)
        Key.Text = Caption
        Key.Cursor = Cursors.Hand
        Controls.Add(Key)
        ' All keys share one handler, which tells them apart by caption.
        AddHandler Key.Click, AddressOf Key_Click
    End Sub

    Private Sub Key_Click(sender As Object, e As EventArgs)
        Dim b As Button = CType(sender, Button)
        ' Letter and digit captions are single characters, so they cannot match the three named
        ' keys and fall to Case Else. Keys add text at the end whatever the caret position.
        Select Case b.Text
            Case "BACK"
                ' The check keeps Substring from being called with a length of -1 on empty text.
                If txtScreen.TextLength <> 0 Then
                    txtScreen.Text = txtScreen.Text.Substring(0, txtScreen.TextLength - 1)
                End If
            Case "SPACE"
                txtScreen.Text = txtScreen.Text & " "
            Case "ENTER"
                ' Setting DialogResult on a form shown with ShowDialog closes it.
                DialogResult = DialogResult.OK
            Case Else
                txtScreen.Text = txtScreen.Text + b.Text
        End Select
    End Sub

End Class
