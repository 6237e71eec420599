''' <summary>
''' Keeps a permission value typed in TxtAttr and the nine three-state boxes in ChArray in step,
''' with three boxes per digit for the groups whose names begin ChO, ChG and ChP. Typing sets each
''' group's boxes from its digit's 4, 2 and 1 bits, and ticking a box rebuilds that group's digit
''' and rewrites the text. IsProgram is raised around each such update so that the events it fires
''' return at once.
''' </summary>
Public Class FrmFileAttr

    Private IsProgram As Boolean = False
    Public selectedcount As Integer = 1

    Private Sub FrmFileAttr_Load(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles MyBase.Load
    End Sub

    Private Sub TxtAttr_TextChanged(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles TxtAttr.TextChanged
        If IsProgram Then Exit Sub
        If TxtAttr.Text.Length < 3 Then Exit Sub
        IsProgram = True
        Dim Digits() As Char = TxtAttr.Text.ToCharArray()
        Dim j As Integer
        Dim start As Integer
        ' A four-character value has its first character skipped, so "0755" sets the boxes the
        ' same way "755" does.
        If Digits.Length = 4 Then
            start = 1
        End If
        For i As Integer = start To Digits.Length - 1
            If IsNumeric(Digits(i)) Then
                If Val(Digits(i)) > 7 Then
                    Digits(i) = (Val(Digits(i)) Mod 8).ToString()(0)
                End If
            ElseIf Not Char.ToLower(Digits(i)) = "x" Then
                ' Letters other than x are folded into 0 to 7 by alphabet position: "a" gives 1,
                ' and "h" gives 8 Mod 8 = 0.
                Digits(i) = ((Asc(Char.ToLower(Digits(i))) - 96) Mod 8).ToString()(0)
            ElseIf Char.ToLower(Digits(i)) = "x" And selectedcount = 1 Then
                Digits(i) = "7"
            End If
            If Not Char.ToLower(Digits(i)) = "x" Then
                ' Bits are taken highest first: "6" checks the 4 box and leaves 2, checks the 2
                ' box and leaves 0, then unchecks the 1 box.
                If Val(Digits(i)) >= 4 Then
                    ChArray(j * 3 + 0).CheckState = CheckState.Checked
                    Digits(i) = (Val(Digits(i)) - 4).ToString()(0)
                Else
                    ChArray(j * 3 + 0).CheckState = CheckState.Unchecked
                End If
                If Val(Digits(i)) >= 2 Then
                    ChArray(j * 3 + 1).CheckState = CheckState.Checked
                    Digits(i) = (Val(Digits(i)) - 2).ToString()(0)
                Else
                    ChArray(j * 3 + 1).CheckState = CheckState.Unchecked
                End If
                If Val(Digits(i)) = 1 Then
                    ChArray(j * 3 + 2).CheckState = CheckState.Checked
                Else
                    ChArray(j * 3 + 2).CheckState = CheckState.Unchecked
                End If
            Else
                ChArray(j * 3 + 0).CheckState = CheckState.Indeterminate
                ChArray(j * 3 + 1).CheckState = CheckState.Indeterminate
                ChArray(j * 3 + 2).CheckState = CheckState.Indeterminate
            End If
            j += 1
        Next
        IsProgram = False
    End Sub

    Private Sub ChArray_CheckStateChanged(ByVal sender As Object, ByVal e As System.EventArgs) Handles ChArray.CheckStateChanged
        If IsProgram Then Exit Sub
        ' The first three letters of the changed box's name choose which group of three boxes to
        ' rebuild.
        Select Case sender.name.substring(0, 3)
            Case "ChO"
                setAttribute(0, 2)
            Case "ChG"
                setAttribute(3, 5)
            Case "ChP"
                setAttribute(6, 8)
        End Select
    End Sub

    Private Sub setAttribute(ByVal FirstBox As Integer, ByVal LastBox As Integer)
        ' A value shorter than three digits is filled with "0" on the right.
        Dim Digits() As Char = TxtAttr.Text.PadRight(3, "0"c).ToCharArray()
        ' FirstBox 0, 3 or 6 gives digit 0, 1 or 2, moved one place right for a four-character
        ' value so that its leading character is kept.
        Dim pos As Integer = Math.Floor(FirstBox / 3)
        If Digits.Length = 4 Then pos += 1
        ' The digit is rebuilt from zero, so ticking the 4 and 1 boxes gives 5; any indeterminate
        ' box turns it into x, and later boxes then add nothing.
        Digits(pos) = "0"
        For j As Integer = FirstBox To LastBox
            If Not Digits(pos) = "x" Then
                Select Case ChArray(j).CheckState
                    Case CheckState.Checked
                        Select Case j Mod 3
                            Case 0
                                Digits(pos) = (Val(Digits(pos)) + 4).ToString()(0)
                            Case 1
                                Digits(pos) = (Val(Digits(pos)) + 2).ToString()(0)
                            Case 2
                                Digits(pos) = (Val(Digits(pos)) + 1).ToString()(0)
                        End Select
                    Case CheckState.Indeterminate
                        Digits(pos) = "x"
                End Select
            End If
        Next
        ' Each append below fires TextChanged, which the raised flag turns away, so the boxes are
        ' not re-parsed from a half-written value.
        IsProgram = True
        TxtAttr.Text = ""
        For j As Integer = 0 To Digits.Length - 1
            TxtAttr.Text += CStr(Digits(j))
        Next
        IsProgram = False
    End Sub

End Class
