''' <summary>
''' On-screen numeric keypad dialog that builds fourteen buttons at load time and sends every click
''' to one handler. The handler chooses its action by the clicked button's Text, editing txtScreen
''' for digits, the period, sign toggle and backspace. ENTER validates the typed value against the
''' options stored by the constructor: negative allowed, inclusive range, and maximum decimal
''' places. Only when validation passes, or the entry is blank, does it set DialogResult to OK, so a
''' caller using ShowDialog gets OK only for an acceptable or empty entry and reads the value from
''' txtScreen.
''' </summary>
Public Class NumPad
    ''' <summary>
    ''' Indices 0 to 13 give fourteen buttons: 0 to 9 are digits, 10 is "+/-", 11 is ".", 12 is
    ''' "BACK" and 13 is "ENTER".
    ''' </summary>
    Dim mybutton(13) As Button
    Private Const StartHorizontal As Integer = 70
    Private Const StartVertical As Integer = 100
    Private Const ButtonWidth As Integer = 80
    Private Const ButtonHeight As Integer = 80
    ''' <summary>
    ''' Defaults used by the parameterless constructor: negatives allowed, no range check, two
    ''' decimal places.
    ''' </summary>
    Private AllowNegative As Boolean = True
    Private SetRangeAllowed As Boolean = False
    Private Max As Decimal = 0
    Private Min As Decimal = 100000
    Private NumDecimalPlaces As Integer = 2


    Public Sub New()
        'Call the default and add your stuff

        Me.InitializeComponent()

    End Sub

    ''' <summary>
    ''' Note the parameter order is maximum before minimum; the range values are only consulted at
    ''' ENTER when pSetRangeAllowed is True.
    ''' </summary>
    Public Sub New(ByVal pAllowNegative As Boolean, ByVal pSetRangeAllowed As Boolean, ByVal pMax As Decimal, ByVal pMin As Decimal, ByVal pNumDecimalPlaces As Integer)
        'Call the default and add your stuff
        Me.InitializeComponent()

        'Add your code here
        AllowNegative = pAllowNegative
        SetRangeAllowed = pSetRangeAllowed
        Max = pMax
        Min = pMin
        NumDecimalPlaces = pNumDecimalPlaces


    End Sub

    Private Sub Numpad_Load(sender As Object, e As EventArgs) Handles Me.Load
        Dim HPosition As Integer = StartHorizontal
        Dim VPosition As Integer = StartVertical
        Dim Counter As Integer
        ' Digits go left to right, three per row, starting at (70,100); after counters 2, 5 and 8
        ' the row moves down 80 and restarts at 70.
        For Counter = 0 To 9
            'Instantiate button
            mybutton(Counter) = New Button()
            mybutton(Counter).TextAlign = ContentAlignment.MiddleCenter
            mybutton(Counter).Font = New Font("Arial", 26, FontStyle.Bold)
            mybutton(Counter).Width = ButtonWidth
            mybutton(Counter).Height = ButtonHeight
            mybutton(Counter).FlatStyle = FlatStyle.Flat
            mybutton(Counter).BackColor = Color.AntiqueWhite
            mybutton(Counter).Location = New Point(HPosition, VPosition)
            ' Counter 0 shows "1" through counter 8 showing "9", and counter 9 wraps to "0"
            ' because 10 Mod 10 is 0.
            mybutton(Counter).Text = ((Counter + 1) Mod 10).ToString
            mybutton(Counter).Cursor = Cursors.Hand

            'Personalize button
            Controls.Add(mybutton(Counter))

            'add click event
            AddHandler mybutton(Counter).Click, AddressOf mybutton_Click

            'move down
            'X Location
            HPosition = HPosition + ButtonWidth
            If (Counter + 1) Mod 3 = 0 Then
                VPosition = VPosition + ButtonHeight
                HPosition = StartHorizontal
            End If

            ' After the third row wraps, the position jumps to 150, the middle column, so "0" sits
            ' at (150,340) with "+/-" and "." filling the left and right columns of that row.
            If Counter = 8 Then
                HPosition = 150
            End If
        Next

        HPosition = StartHorizontal
        'Instantiate button
        mybutton(10) = New Button()
        mybutton(10).TextAlign = ContentAlignment.MiddleCenter
        mybutton(10).Font = New Font("Arial", 26, FontStyle.Bold)
        mybutton(10).Width = ButtonWidth
        mybutton(10).Height = ButtonHeight
        mybutton(10).FlatStyle = FlatStyle.Flat
        mybutton(10).BackColor = Color.AntiqueWhite
        mybutton(10).Location = New Point(HPosition, VPosition)
        mybutton(10).Text = "+/-"
        mybutton(10).Cursor = Cursors.Hand

        Controls.Add(mybutton(10))
        AddHandler mybutton(10).Click, AddressOf mybutton_Click

        ' Skipping 160 from x=70 places "." at x=230, the right column beside "0".
        HPosition = HPosition + 160

        'Instantiate button
        mybutton(11) = New Button()
        mybutton(11).TextAlign = ContentAlignment.MiddleCenter
        mybutton(11).Font = New Font("Arial", 26, FontStyle.Bold)
        mybutton(11).Width = ButtonWidth
        mybutton(11).Height = ButtonHeight
        mybutton(11).FlatStyle = FlatStyle.Flat
        mybutton(11).BackColor = Color.AntiqueWhite
        mybutton(11).Location = New Point(HPosition, VPosition)
        mybutton(11).Text = "."
        mybutton(11).Cursor = Cursors.Hand

        Controls.Add(mybutton(11))
        AddHandler mybutton(11).Click, AddressOf mybutton_Click

        HPosition = StartHorizontal
        ' The last row sits below the digit block: BACK at (70,420) and a double-width ENTER at
        ' (150,420) spanning the middle and right columns.
        VPosition = VPosition + ButtonHeight
        'Instantiate button
        mybutton(12) = New Button()
        mybutton(12).TextAlign = ContentAlignment.MiddleCenter
        mybutton(12).Font = New Font("Arial", 14, FontStyle.Bold)
        mybutton(12).Width = ButtonWidth
        mybutton(12).Height = ButtonHeight
        mybutton(12).FlatStyle = FlatStyle.Flat
        mybutton(12).BackColor = Color.AntiqueWhite
        mybutton(12).Location = New Point(HPosition, VPosition)
        mybutton(12).Text = "BACK"
        mybutton(12).Cursor = Cursors.Hand

        Controls.Add(mybutton(12))
        AddHandler mybutton(12).Click, AddressOf mybutton_Click

        HPosition = HPosition + ButtonWidth
        'Instantiate button
        mybutton(13) = New Button()
        mybutton(13).TextAlign = ContentAlignment.MiddleCenter
        mybutton(13).Font = New Font("Arial", 14, FontStyle.Bold)
        mybutton(13).Width = ButtonWidth * 2
        mybutton(13).Height = ButtonHeight
        mybutton(13).FlatStyle = FlatStyle.Flat
        mybutton(13).BackColor = Color.AntiqueWhite
        mybutton(13).Location = New Point(HPosition, VPosition)
        mybutton(13).Text = "ENTER"
        mybutton(13).Cursor = Cursors.Hand

        Controls.Add(mybutton(13))
        AddHandler mybutton(13).Click, AddressOf mybutton_Click
    End Sub

    Private Sub mybutton_Click(sender As Object, e As EventArgs)
        Dim b As Button = CType(sender, Button)
        ' Dispatch depends on the exact button captions, so renaming a caption also requires
        ' changing its Case; digits fall through to Case Else and are appended.
        Select Case b.Text
            Case "BACK"
                ' Guard keeps Substring from being called with a negative length on an empty
                ' screen.
                If txtScreen.TextLength <> 0 Then
                    txtScreen.Text = txtScreen.Text.Substring(0, txtScreen.TextLength - 1)
                End If
            Case "ENTER"
                'Validate entry
                Dim idxPeriod As Integer
                Dim DecPlaces As Integer
                'first check to make sure that this not a blank entry, which corresponds to leaving the value unchanged
                If txtScreen.Text.Trim = "" Then
                    DialogResult = DialogResult.OK
                    Exit Sub
                ElseIf Not IsNumeric(txtScreen.Text.Trim) Then
                    MsgBox(My.Resources.FormResources.rsInvalidEntry)
                    Exit Sub
                End If

                ' With a range set, both bounds are inclusive and the separate negative check is
                ' skipped, so Min alone governs negative entries in that mode.
                If SetRangeAllowed Then
                    If CDec(txtScreen.Text) < Min Then
                        MsgBox(My.Resources.FormResources.rsEntryTooLow & Min.ToString)
                        Exit Sub
                    ElseIf CDec(txtScreen.Text) > Max Then
                        MsgBox(My.Resources.FormResources.rsEntryTooHigh & Max.ToString)
                        Exit Sub
                    End If
                ElseIf (Not AllowNegative) And CDec(txtScreen.Text) < 0 Then
                    MsgBox(My.Resources.FormResources.rsEntryCannotBeNegative)
                    Exit Sub
                End If
                ' Decimal places are counted as the characters after the period, for example
                ' "12.345" gives index 2 and three places, which the default limit of two rejects;
                ' "-5." counts zero places.
                idxPeriod = txtScreen.Text.Trim.IndexOf(".")
                If idxPeriod = -1 Then
                    DecPlaces = 0
                Else
                    DecPlaces = txtScreen.Text.Trim.Substring(idxPeriod + 1).Length
                End If
                If DecPlaces > NumDecimalPlaces Then
                    MsgBox(My.Resources.FormResources.rsTooManyDecimalPlaces & NumDecimalPlaces.ToString)
                    Exit Sub
                End If
                ' Reached only after every check passes; each failure shows a message and leaves
                ' the dialog open for correction.
                DialogResult = DialogResult.OK
            Case "SPACE"
                txtScreen.Text = txtScreen.Text & " "
            Case "+/-"
                ' The sign key does nothing when negatives are disallowed; otherwise it adds or
                ' removes a leading minus, or starts an empty entry with "-".
                If Not AllowNegative Then
                    Exit Sub
                End If
                If txtScreen.TextLength > 0 Then
                    If txtScreen.Text.Substring(0, 1) = "-" Then
                        txtScreen.Text = txtScreen.Text.Substring(1)
                    Else
                        txtScreen.Text = "-" & txtScreen.Text
                    End If
                Else
                    txtScreen.Text = "-"
                End If
            Case "."
                ' Permits at most one period in the entry.
                If txtScreen.Text.Contains(".") Then Exit Sub
                txtScreen.Text = txtScreen.Text + b.Text
            Case Else
                txtScreen.Text = txtScreen.Text + b.Text
        End Select

    End Sub


End Class
