' Handles Enter and Tab in three percentage boxes, QuotaOng, QuotaTerzi and QuotaVal. Each
' committed entry is formatted to two decimals, and a value above 100 is reset to 0,00.
' QuoteTotali is then recomputed as the sum of the three, and QuotaDonor as 100 minus that sum. A
' valid entry moves focus along QuotaOng, QuotaTerzi, QuotaVal, Giorni, while non-numeric text is
' reset to 0,00 and focus stays put. Report falls back to 12 when left non-numeric, and Enter or
' Tab moves on from it to Data0.
Option Strict Off
Option Explicit On
Imports VB = Microsoft.VisualBasic
Partial Friend Class Project
	Inherits System.Windows.Forms.Form

	Private Sub QuotaOng_KeyPress(ByVal eventSender As System.Object, ByVal eventArgs As System.Windows.Forms.KeyPressEventArgs) Handles QuotaOng.KeyPress
		' Only Enter (13) and Tab (9) commit a value; any other key reaches the box unchanged.
		' Marking the key Handled keeps the Enter or Tab character out of the text.
		Dim KeyAscii As Short = Asc(eventArgs.KeyChar)
		If KeyAscii = 13 Or KeyAscii = 9 Then
			eventArgs.Handled = True
			
            ' Numeric text is formatted and the totals recalculated; anything else goes to the
            ' reset branch below.
            If IsNumeric(QuotaOng.Text) Then
                ' When IsNothing.IsNt holds, focus just moves on and the totals are left as they
                ' were.
                If IsNothing.IsNt(QuotaOng.Text) Then

                    QuotaTerzi.Focus()

                Else

                    Dim Testo As String = QuotaOng.Text
                    ' The text passes through ControllaVirgola before FormatNumber fixes it to two
                    ' decimals, so 7.5 is shown as 7,50 under a comma-decimal culture.
                    ControllaVirgola(Testo)
                    QuotaOng.Text = FormatNumber(Testo, 2)
                    ' A single share over 100 is rejected: 150 becomes 0,00 before the totals are
                    ' computed.
                    If CDbl(QuotaOng.Text) > 100 Then
                        QuotaOng.Text = "0,00"
                    End If
                    ' The boxes get 0,00 when IsNothing.IsNt holds, so the CDbl calls below always
                    ' have text to convert.
                    If IsNothing.IsNt(QuotaTerzi.Text) Then QuotaTerzi.Text = "0,00"
                    If IsNothing.IsNt(QuotaOng.Text) Then QuotaOng.Text = "0,00"
                    If IsNothing.IsNt(QuotaVal.Text) Then QuotaVal.Text = "0,00"
                    ' Sums the three shares; the + 0 terms leave the value unchanged. With 30, 20
                    ' and 10 this gives 60,00.
                    QuoteTotali.Text = FormatNumber(CDbl(QuotaOng.Text) + 0 + (CDbl(QuotaVal.Text) + 0) + (CDbl(QuotaTerzi.Text) + 0), 2)
                    ' QuotaDonor takes what remains of 100: with 30, 20 and 10 it shows 40,00, and
                    ' if the shares add to 120 it shows -20,00.
                    QuotaDonor.Text = FormatNumber(100 - ((CDbl(QuotaOng.Text) + 0 + (CDbl(QuotaTerzi.Text) + 0)) + (CDbl(QuotaVal.Text) + 0)), 2)
                    QuotaTerzi.Focus()

                End If

            Else

                ' Non-numeric text in QuotaOng becomes 0,00 and the totals are still refreshed, so
                ' they reflect the reset.
                If IsNothing.IsNt(QuotaTerzi.Text) Then QuotaTerzi.Text = "0,00"
                If Not IsNumeric(QuotaOng.Text) Then QuotaOng.Text = "0,00"
                If IsNothing.IsNt(QuotaVal.Text) Then QuotaVal.Text = "0,00"
                QuoteTotali.Text = FormatNumber(CDbl(QuotaOng.Text) + 0 + (CDbl(QuotaVal.Text) + 0) + (CDbl(QuotaTerzi.Text) + 0), 2)
                QuotaDonor.Text = FormatNumber(100 - ((CDbl(QuotaOng.Text) + 0 + (CDbl(QuotaTerzi.Text) + 0)) + (CDbl(QuotaVal.Text) + 0)), 2)
                ' Focus stays on QuotaOng so the value can be typed again.
                QuotaOng.Focus()

            End If
			
		End If
	End Sub
	
	Private Sub QuotaTerzi_Enter(ByVal eventSender As System.Object, ByVal eventArgs As System.EventArgs) Handles QuotaTerzi.Enter
        ' When IsNothing.IsNt holds, QuotaTerzi is given 0,00 on entry, then its whole text is
        ' selected so the first keystroke replaces it.
        If IsNothing.IsNt(QuotaTerzi.Text) Then QuotaTerzi.Text = "0,00"
        With QuotaTerzi
			.Select(0, Len(.Text))
		End With
	End Sub
	
	Private Sub QuotaTerzi_KeyPress(ByVal eventSender As System.Object, ByVal eventArgs As System.Windows.Forms.KeyPressEventArgs) Handles QuotaTerzi.KeyPress
		Dim KeyAscii As Short = Asc(eventArgs.KeyChar)
		If KeyAscii = 13 Or KeyAscii = 9 Then
			eventArgs.Handled = True
			
            ' Follows the same steps as QuotaOng_KeyPress, but a committed value sends focus on to
            ' QuotaVal.
            If IsNumeric(QuotaTerzi.Text) Then
                If IsNothing.IsNt(QuotaTerzi.Text) Then

                    QuotaVal.Focus()

                Else


                    Dim Testo As String = QuotaTerzi.Text
                    ControllaVirgola(Testo)
                    QuotaTerzi.Text = FormatNumber(Testo, 2)

                    If CDbl(QuotaTerzi.Text) > 100 Then
                        QuotaTerzi.Text = "0,00"
                    End If

                    If IsNothing.IsNt(QuotaTerzi.Text) Then QuotaTerzi.Text = "0,00"
                    If IsNothing.IsNt(QuotaOng.Text) Then QuotaOng.Text = "0,00"
                    If IsNothing.IsNt(QuotaVal.Text) Then QuotaVal.Text = "0,00"
                    QuoteTotali.Text = FormatNumber(CDbl(QuotaOng.Text) + 0 + (CDbl(QuotaVal.Text) + 0) + (CDbl(QuotaTerzi.Text) + 0), 2)
                    QuotaDonor.Text = FormatNumber(100 - ((CDbl(QuotaOng.Text) + 0 + (CDbl(QuotaTerzi.Text) + 0)) + (CDbl(QuotaVal.Text) + 0)), 2)

                    QuotaVal.Focus()

                End If

            Else

                If Not IsNumeric(QuotaTerzi.Text) Then QuotaTerzi.Text = "0,00"
                If IsNothing.IsNt(QuotaOng.Text) Then QuotaOng.Text = "0,00"
                If IsNothing.IsNt(QuotaVal.Text) Then QuotaVal.Text = "0,00"
                QuoteTotali.Text = FormatNumber(CDbl(QuotaOng.Text) + 0 + (CDbl(QuotaVal.Text) + 0) + (CDbl(QuotaTerzi.Text) + 0), 2)
                QuotaDonor.Text = FormatNumber(100 - ((CDbl(QuotaOng.Text) + 0 + (CDbl(QuotaTerzi.Text) + 0)) + (CDbl(QuotaVal.Text) + 0)), 2)

                ' Rejected text leaves focus on QuotaTerzi.
                QuotaTerzi.Focus()

            End If

		End If
	End Sub
	
	Private Sub QuotaVal_Enter(ByVal eventSender As System.Object, ByVal eventArgs As System.EventArgs) Handles QuotaVal.Enter
        If IsNothing.IsNt(QuotaVal.Text) Then QuotaVal.Text = "0,00"
        With QuotaVal
			.Select(0, Len(.Text))
		End With
	End Sub
	
	Private Sub QuotaVal_KeyPress(ByVal eventSender As System.Object, ByVal eventArgs As System.Windows.Forms.KeyPressEventArgs) Handles QuotaVal.KeyPress
		Dim KeyAscii As Short = Asc(eventArgs.KeyChar)
		If KeyAscii = 13 Or KeyAscii = 9 Then
			eventArgs.Handled = True
			

            ' Same steps again; QuotaVal is the last share, so a committed value moves focus out
            ' of the group to Giorni.
            If IsNumeric(QuotaVal.Text) Then

                If IsNothing.IsNt(QuotaVal.Text) Then

                    Giorni.Focus()

                Else

                    Dim Testo As String = QuotaVal.Text
                    ControllaVirgola(Testo)
                    QuotaVal.Text = FormatNumber(Testo, 2)

                    If CDbl(QuotaVal.Text) > 100 Then
                        QuotaVal.Text = "0,00"
                    End If


                    If IsNothing.IsNt(QuotaTerzi.Text) Then QuotaTerzi.Text = "0,00"
                    If IsNothing.IsNt(QuotaOng.Text) Then QuotaOng.Text = "0,00"
                    If IsNothing.IsNt(QuotaVal.Text) Then QuotaVal.Text = "0,00"
                    QuoteTotali.Text = FormatNumber(CDbl(QuotaOng.Text) + 0 + (CDbl(QuotaVal.Text) + 0) + (CDbl(QuotaTerzi.Text) + 0), 2)
                    QuotaDonor.Text = FormatNumber(100 - ((CDbl(QuotaOng.Text) + 0 + (CDbl(QuotaTerzi.Text) + 0)) + (CDbl(QuotaVal.Text) + 0)), 2)

                    Giorni.Focus()

                End If

            Else

                If IsNothing.IsNt(QuotaTerzi.Text) Then QuotaTerzi.Text = "0,00"
                If IsNothing.IsNt(QuotaOng.Text) Then QuotaOng.Text = "0,00"
                If Not IsNumeric(QuotaVal.Text) Then QuotaVal.Text = "0,00"
                QuoteTotali.Text = FormatNumber(CDbl(QuotaOng.Text) + 0 + (CDbl(QuotaVal.Text) + 0) + (CDbl(QuotaTerzi.Text) + 0), 2)
                QuotaDonor.Text = FormatNumber(100 - ((CDbl(QuotaOng.Text) + 0 + (CDbl(QuotaTerzi.Text) + 0)) + (CDbl(QuotaVal.Text) + 0)), 2)
                QuotaVal.Focus()

            End If
			
		End If
	End Sub
	
	Private Sub Report_Enter(ByVal eventSender As System.Object, ByVal eventArgs As System.EventArgs) Handles Report.Enter
		With Report
			' Report selects all its text on entry, as the share boxes do, but gets no default
			' filled in first.
			.Select(0, Len(.Text))
		End With
	End Sub
	
	Private Sub Report_KeyPress(ByVal eventSender As System.Object, ByVal eventArgs As System.Windows.Forms.KeyPressEventArgs) Handles Report.KeyPress
		Dim KeyAscii As Short = Asc(eventArgs.KeyChar)
		' Enter or Tab only moves focus to Data0; the value is checked in Report_Leave.
		If KeyAscii = 13 Or KeyAscii = 9 Then
			eventArgs.Handled = True
			Data0.Focus()
			
		End If
	End Sub
	Private Sub Report_Leave(ByVal eventSender As System.Object, ByVal eventArgs As System.EventArgs) Handles Report.Leave
        ' Leaving Report with non-numeric text puts 12 back; Option Strict Off lets the integer be
        ' assigned to Text as "12".
        If IsNumeric(Report.Text) = False Then Report.Text = 12
	End Sub
End Class
