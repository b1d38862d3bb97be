' Loads the selected bank account's details into the form and writes each edit of the bank,
' company code and date boxes straight to the database. VisualizzaBanca reads the BancheSedi row
' for C_banca and derives the foreign, SEPA and single-currency settings from its currency id. It
' also passes the IBAN-derived codes to AggiornaDistinte and then recomputes the Sepa column of
' FornitoriPreparaPagamentiManServer. Each editable box selects all its text on entry and commits
' on Enter or Tab through an UPDATE built by concatenation, doubling single quotes. It then moves
' focus along a fixed chain. State is shared through class-level fields such as sql, Stringa,
' C_banca, C_ValutaB and the P_ flags, so every write uses whichever bank C_banca holds at that
' moment.
Option Strict Off
Option Explicit On
Imports VB = Microsoft.VisualBasic
Partial Friend Class PagamentiEmissione4
    Inherits System.Windows.Forms.Form

    Private Sub VisualizzaBanca()

        ' IbanSwift and NomeB are cleared before the null check on C_banca, while CCorr and MioBic
        ' are cleared after it, so when no bank is chosen those two keep their previous text.
        IbanSwift.Text = ""
        NomeB.Text = ""
        ' From here any runtime error shows its message, saves the current sql through
        ' SalvaInTxtComando and resumes at the statement after the failing one; sql holds the last
        ' statement built, not necessarily the failing one, e.g. an error inside CaricaValore logs
        ' the SELECT on BancheSedi.
        On Error GoTo Errori

        If IsNt(C_banca) Then Exit Sub
        CCorr.Text = ""
        MioBic.Text = ""
        ' C_banca is concatenated unquoted, so it must be a numeric account id; the ORDER BY
        ' matters only if several BancheSedi rows share that IDConto, because just the first row
        ' is read.
        sql = " SELECT  "
        sql = sql & vbCrLf & "FEP.IDBanca"
        sql = sql & vbCrLf & ", C.NomeConto As BLine"
        sql = sql & vbCrLf & ", C.IdConto As IdContoB"
        sql = sql & vbCrLf & ", C.IdGruppi As IdGruppi"
        sql = sql & vbCrLf & ", FEP.nomeconto AS NomeConto"
        sql = sql & vbCrLf & ", FEP.ABI"
        sql = sql & vbCrLf & ", FEP.CAB"
        sql = sql & vbCrLf & ", FEP.ccorrente"
        sql = sql & vbCrLf & ", FEP.cin"
        sql = sql & vbCrLf & ", FEP.IBAN"
        sql = sql & vbCrLf & ", FEP.Swift"
        sql = sql & vbCrLf & ", FEP.IDValuta"
        sql = sql & vbCrLf & ", Fep.IDSede"
        sql = sql & vbCrLf & "FROM  "
        sql = sql & vbCrLf & "BancheSedi FEP "
        sql = sql & vbCrLf & "INNER JOIN conti C ON FEP.IDConto = C.IdConto "
        sql = sql & vbCrLf & "Where  "
        sql = sql & vbCrLf & "FEP.IdConto = " & C_banca
        sql = sql & vbCrLf & "ORDER BY  "
        sql = sql & vbCrLf & "C.IdGruppi"
        sql = sql & vbCrLf & ",  FEP.IDValuta"
        sql = sql & vbCrLf & ", C.NomeConto"

        ' Reset so the flag comes only from the row read below or from the currency tests that
        ' follow.
        CheckEstero.CheckState = 0
        With rrcd0
            .Open(sql, cn, 3, 3)
            If Not .EOF Then
                ' C_ValutaB is only overwritten when IDValuta is not null; otherwise it stays 0,
                ' as when nothing was ever loaded.
                C_ValutaB = 0
                If Not IsDBNull(!Idvaluta.Value) Then C_ValutaB = !Idvaluta.Value
                ' A group id ending in ".2" (for example "12.2") or a currency id above 1001 marks
                ' the account as foreign.
                If !Idgruppi.Value Like "*.2" Or C_ValutaB > 1001 Then CheckEstero.CheckState = 1
                If Not IsDBNull(!ccorrente.Value) Then CCorr.Text = Trim(!ccorrente.Value)
                If Not IsDBNull(!NomeConto.Value) Then NomeB.Text = !NomeConto.Value
                If Not IsDBNull(!iban.Value) Then IbanSwift.Text = Trim(!iban.Value)
                If Not IsDBNull(!swift.Value) Then MioBic.Text = Trim(!swift.Value)
            End If
            .Close()
        End With

        ' Any currency other than 1001, including 0 when IDValuta was null, turns SEPA off and
        ' foreign on; if no row was found at all, C_ValutaB still holds the value from the
        ' previous call.
        If C_ValutaB <> 1001 Then
            P_Sepa = False
            CheckSepa.CheckState = 0
            P_Estero = True
            CheckEstero.CheckState = 1
        End If
        If Not IsNt(IbanSwift.Text) Then
            Dim IbanE As String
            IbanE = Trim(IbanSwift.Text)
            ' Only when VerificaIban accepts the trimmed IBAN are the code fields rebuilt from
            ' P_Abi, P_Cab, P_CCorr and P_Cin. Each is left empty when IsNt reports it null, and
            ' the results are sent with C_banca to AggiornaDistinte.
            If VerificaIban(IbanE) Then
                MIOCcorrente = ""
                MioCab = ""
                MIOAbi = ""
                MIOCin = ""
                MIOCcorrente = ""
                MIOCin = P_Cin

                If Not IsNt(P_Abi) Then MIOAbi = P_Abi
                If Not IsNt(P_Cab) Then MioCab = P_Cab
                If Not IsNt(P_CCorr) Then MIOCcorrente = P_CCorr
                If Not IsNt(P_Cin) Then MIOCin = P_Cin
                ' The parentheses around C_banca pass a copy, so AggiornaDistinte cannot change
                ' C_banca even if its parameter is ByRef.
                AggiornaDistinte((C_banca), IbanE, MIOAbi, MioCab, MIOCin, MIOCcorrente)

            End If
        End If
        If Not IsNt(C_ValutaB) Then
            Valuta.Text = CaricaValore("Valute", "descrizione", "id", C_ValutaB)
            ' Worked cases: 1002 loads the full list from StringaDcValute and leaves CheckEstero
            ' at 1. 1001 loads only that currency, sets C_Valuta to 1001 and then P_euro. An id
            ' below 1001 also takes the single-currency branch but still gets the foreign flags at
            ' the next test.
            If C_ValutaB > 1001 Then
                P_Sepa = False
                CheckSepa.CheckState = 0
                P_Estero = True
                ' CheckEstero ends at 1 in this branch; it is 0 only while DcValute is being
                ' filled.
                CheckEstero.CheckState = 0
                sql = StringaDcValute()
                CaricaCB(DcValute, sql, "descrizione", "id")
                CheckEstero.CheckState = 1
            Else
                sql = "SELECT Id,Descrizione FROM Valute WHERE Id = 1001"
                CaricaCB(DcValute, sql, "descrizione", "id")
                C_Valuta = 1001
                DcValute.Text = CaricaValore("Valute", "descrizione", "id", C_Valuta)

            End If
            If C_ValutaB <> 1001 Then
                P_Sepa = False
                P_Estero = True
                CheckSepa.CheckState = 0
                CheckEstero.CheckState = 1
            Else
                P_euro = True
                CheckEuro.CheckState = 1

            End If

            ' P_euro is set but never cleared in this method, so a true value left by an earlier
            ' call still restricts DcValute to 1001 below.
            If CheckEuro.CheckState = 1 And C_ValutaB = 1001 Then
                P_euro = True
                CheckEuro.CheckState = 1
            End If
            If P_euro Then
                sql = "SELECT Id,Descrizione FROM Valute WHERE Id = 1001"
                CaricaCB(DcValute, sql, "descrizione", "id")
            End If
        End If


        If Not IsNt(C_banca) Then
            DCBanca.Text = CaricaValore("conti", "nomeconto + ' ' + contoreport", "idconto", C_banca)
        End If
        ' These two updates mark a FornitoriPreparaPagamentiManServer row as SEPA exactly when its
        ' IdValuta is 1001 and its IdStato matches a Stati row with Sepa = 1. A row with null
        ' IdValuta and such a state matches neither WHERE under SQL null logic, so its Sepa is
        ' left unchanged.
        sql = "update FornitoriPreparaPagamentiManServer set Sepa = 1"
        sql = sql & vbCrLf & "Where IdValuta = 1001  "
        sql = sql & vbCrLf & "AND EXIsts (Select idStato From Stati where Sepa = 1 and IdStato=FornitoriPreparaPagamentiManServer.IdStato)  "
        cn.Execute(sql)
        sql = "update FornitoriPreparaPagamentiManServer set Sepa = 0"
        sql = sql & vbCrLf & "Where NOT IdValuta = 1001  "
        sql = sql & vbCrLf & "OR NOT EXISTS (Select idStato From Stati where Sepa = 1 and IdStato=FornitoriPreparaPagamentiManServer.IdStato)  "
        cn.Execute(sql)
        ' CaricaDcBitem is called only after both Sepa updates have run.
        CaricaDcBitem()
        Exit Sub
Errori:
        MsgBox(Err.Description)
        SalvaInTxtComando(sql)
        Resume Next

    End Sub
    ''' <summary>
    ''' Selecting all text on entry lets typing replace the old value; the other Enter handlers in
    ''' this class repeat the pattern.
    ''' </summary>
    Private Sub MioBIC_Enter(ByVal eventSender As System.Object, ByVal eventArgs As System.EventArgs) Handles MioBic.Enter
        With MioBic
            .SelectionStart = 0
            .SelectionLength = Len(.Text)
        End With
    End Sub
    ''' <summary>
    ''' Enter (13) or Tab (9) commits the BIC; Handled keeps the key from reaching the box. The
    ''' trimmed value, quotes doubled, goes to the bank row and to MioSwift in three payment tables
    ''' for the same bank id, then RidimensioBanche runs. An empty box writes nothing, but focus
    ''' still moves to NomeB.
    ''' </summary>
    Private Sub MioBIC_KeyPress(ByVal eventSender As System.Object, ByVal eventArgs As System.Windows.Forms.KeyPressEventArgs) Handles MioBic.KeyPress
        Dim KeyAscii As Short = Asc(eventArgs.KeyChar)


        If KeyAscii = 13 Or KeyAscii = 9 Then
            eventArgs.Handled = True
            If Not IsNt(MioBic.Text) Then
                sql = " UPDATE  BancheSedi SET Swift ='" & Replace(Trim(MioBic.Text), "'", "''") & "' WHERE IDConto=" & C_banca
                cn.Execute(sql)
                sql = "UPDATE  FornitoriPreparaPagamentiManServer SET MioSwift='" & Replace(Trim(MioBic.Text), "'", "''") & "'"
                sql = sql & vbCrLf & " where  IdBanca=" & C_banca
                cn.Execute(sql)
                sql = "UPDATE  PagamentiDistintaDefinitiva SET MioSwift='" & Replace(Trim(MioBic.Text), "'", "''") & "'"
                sql = sql & vbCrLf & " where  IdBanca=" & C_banca
                cn.Execute(sql)
                sql = "UPDATE  FornitoriEmettiPagamenti SET MioSwift='" & Replace(Trim(MioBic.Text), "'", "''") & "'"
                sql = sql & vbCrLf & " where  IdBanca=" & C_banca
                cn.Execute(sql)
                RidimensioBanche()
            End If
            NomeB.Focus()

        End If
    End Sub
    Private Sub IbanSwift_Enter(ByVal eventSender As System.Object, ByVal eventArgs As System.EventArgs) Handles IbanSwift.Enter
        With IbanSwift
            .SelectionStart = 0
            .SelectionLength = Len(.Text)
        End With
    End Sub
    ''' <summary>
    ''' Commits on Enter or Tab. An IBAN rejected by VerificaIban is neither saved nor propagated,
    ''' and focus still moves to MioBic.
    ''' </summary>
    Private Sub IbanSwift_KeyPress(ByVal eventSender As System.Object, ByVal eventArgs As System.Windows.Forms.KeyPressEventArgs) Handles IbanSwift.KeyPress
        Dim KeyAscii As Short = Asc(eventArgs.KeyChar)


        If KeyAscii = 13 Or KeyAscii = 9 Then
            eventArgs.Handled = True
            If Not IsNt(IbanSwift.Text) Then
                If Not VerificaIban(IbanSwift.Text) Then
                Else
                    ' BancheSedi receives the text untrimmed, whereas AggiornaDistinte below
                    ' receives the trimmed value held in Stringa.
                    sql = " UPDATE  BancheSedi SET IBAN ='" & Replace(IbanSwift.Text, "'", "''") & "' WHERE IDConto=" & C_banca
                    cn.Execute(sql)
                    Stringa = Trim(IbanSwift.Text)
                    If VerificaIban(Stringa) Then
                        Dim IbanE As String
                        IbanE = Stringa
                        MIOCcorrente = ""
                        MioCab = ""
                        MIOAbi = ""
                        MIOCin = ""
                        MIOCcorrente = ""
                        MIOCin = P_Cin

                        If Not IsNt(P_Abi) Then MIOAbi = P_Abi
                        If Not IsNt(P_Cab) Then MioCab = P_Cab
                        If Not IsNt(P_CCorr) Then MIOCcorrente = P_CCorr
                        If Not IsNt(P_Cin) Then MIOCin = P_Cin
                        AggiornaDistinte((C_banca), IbanE, MIOAbi, MioCab, MIOCin, MIOCcorrente)

                        RidimensioBanche()
                    End If
                End If
            End If
            MioBic.Focus()
        End If
    End Sub
    Private Sub NomeB_Enter(ByVal eventSender As System.Object, ByVal eventArgs As System.EventArgs) Handles NomeB.Enter
        With NomeB
            .SelectionStart = 0
            .SelectionLength = Len(.Text)
        End With
    End Sub
    ''' <summary>
    ''' Saves the display name to BancheSedi for C_banca only; unlike the BIC, it is not copied into
    ''' the payment tables.
    ''' </summary>
    Private Sub NomeB_KeyPress(ByVal eventSender As System.Object, ByVal eventArgs As System.Windows.Forms.KeyPressEventArgs) Handles NomeB.KeyPress
        Dim KeyAscii As Short = Asc(eventArgs.KeyChar)


        If KeyAscii = 13 Or KeyAscii = 9 Then
            eventArgs.Handled = True
            If Not IsNt(NomeB.Text) Then
                sql = " UPDATE  BancheSedi SET NomeConto ='" & Replace(NomeB.Text, "'", "''") & "' WHERE IDConto=" & C_banca
                cn.Execute(sql)
            End If
            CCorr.Focus()
        End If
    End Sub
    Private Sub C_CBI_Enter(ByVal eventSender As System.Object, ByVal eventArgs As System.EventArgs) Handles C_CBI.Enter
        With C_CBI
            .SelectionStart = 0
            .SelectionLength = Len(.Text)
        End With
    End Sub

    ''' <summary>
    ''' IdentificativoCBI and EnteCBI are set on every DatiAzienda row, since the UPDATE has no
    ''' WHERE; C_CBI1 writes the same columns, so the box committed last wins.
    ''' </summary>
    Private Sub C_CBI_KeyPress(ByVal eventSender As System.Object, ByVal eventArgs As System.Windows.Forms.KeyPressEventArgs) Handles C_CBI.KeyPress
        Dim KeyAscii As Short = Asc(eventArgs.KeyChar)


        If KeyAscii = 13 Or KeyAscii = 9 Then
            eventArgs.Handled = True
            If Not IsNt(C_CBI.Text) Then
                Stringa = Trim(C_CBI.Text)
                C_CBI.Text = Stringa
                sql = " UPDATE  DatiAzienda SET IdentificativoCBI ='" & Replace(Stringa, "'", "''") & "', EnteCBI = 'CBI'"
                cn.Execute(sql)
            End If

            DCBanca.Focus()
        End If
    End Sub
    Private Sub C_CBI1_Enter(ByVal eventSender As System.Object, ByVal eventArgs As System.EventArgs) Handles C_CBI1.Enter
        With C_CBI1
            .SelectionStart = 0
            .SelectionLength = Len(.Text)
        End With
    End Sub

    ''' <summary>
    ''' Same write as C_CBI, but it continues the second focus chain, C_SIA1 to C_CBI1 to TextBox1.
    ''' </summary>
    Private Sub C_CBI1_KeyPress(ByVal eventSender As System.Object, ByVal eventArgs As System.Windows.Forms.KeyPressEventArgs) Handles C_CBI1.KeyPress
        Dim KeyAscii As Short = Asc(eventArgs.KeyChar)


        If KeyAscii = 13 Or KeyAscii = 9 Then
            eventArgs.Handled = True
            If Not IsNt(C_CBI1.Text) Then
                Stringa = Trim(C_CBI1.Text)
                C_CBI1.Text = Stringa
                sql = " UPDATE  DatiAzienda SET IdentificativoCBI ='" & Replace(Stringa, "'", "''") & "', EnteCBI = 'CBI'"
                cn.Execute(sql)
            End If

            TextBox1.Focus()
        End If
    End Sub
    Private Sub C_Sia_Enter(ByVal eventSender As System.Object, ByVal eventArgs As System.EventArgs) Handles C_SIA.Enter
        With C_SIA
            .SelectionStart = 0
            .SelectionLength = Len(.Text)
        End With
    End Sub

    ''' <summary>
    ''' CodiceSia is written to every DatiAzienda row, and C_SIA1 writes the same column; focus then
    ''' follows C_SIA to C_CBI to DCBanca.
    ''' </summary>
    Private Sub C_Sia_KeyPress(ByVal eventSender As System.Object, ByVal eventArgs As System.Windows.Forms.KeyPressEventArgs) Handles C_SIA.KeyPress
        Dim KeyAscii As Short = Asc(eventArgs.KeyChar)

        If KeyAscii = 13 Or KeyAscii = 9 Then
            eventArgs.Handled = True
            If Not IsNt(C_SIA.Text) Then
                Stringa = Trim(C_SIA.Text)
                C_SIA.Text = Stringa
                sql = " UPDATE  DatiAzienda SET CodiceSia ='" & Replace(Stringa, "'", "''") & "'"
                cn.Execute(sql)
            End If

            C_CBI.Focus()
        End If
    End Sub
    Private Sub C_SIA1_Enter(ByVal eventSender As System.Object, ByVal eventArgs As System.EventArgs) Handles C_SIA1.Enter
        With C_SIA1
            .SelectionStart = 0
            .SelectionLength = Len(.Text)
        End With
    End Sub

    Private Sub C_SIA1_KeyPress(ByVal eventSender As System.Object, ByVal eventArgs As System.Windows.Forms.KeyPressEventArgs) Handles C_SIA1.KeyPress
        Dim KeyAscii As Short = Asc(eventArgs.KeyChar)


        If KeyAscii = 13 Or KeyAscii = 9 Then
            eventArgs.Handled = True
            If Not IsNt(C_SIA1.Text) Then
                Stringa = Trim(C_SIA1.Text)
                C_SIA1.Text = Stringa
                sql = " UPDATE  DatiAzienda SET CodiceSia ='" & Replace(Stringa, "'", "''") & "'"
                cn.Execute(sql)
            End If

            C_CBI1.Focus()
        End If
    End Sub
    Private Sub CCorr_Enter(ByVal eventSender As System.Object, ByVal eventArgs As System.EventArgs) Handles CCorr.Enter
        With CCorr
            .SelectionStart = 0
            .SelectionLength = Len(.Text)
        End With
    End Sub
    ''' <summary>
    ''' Stores the trimmed account number for C_banca only and moves on to TextBox2; the
    ''' MIOCcorrente sent to AggiornaDistinte comes from the P_CCorr field instead.
    ''' </summary>
    Private Sub CCorr_KeyPress(ByVal eventSender As System.Object, ByVal eventArgs As System.Windows.Forms.KeyPressEventArgs) Handles CCorr.KeyPress
        Dim KeyAscii As Short = Asc(eventArgs.KeyChar)

        If KeyAscii = 13 Or KeyAscii = 9 Then
            eventArgs.Handled = True
            If Not IsNt(CCorr.Text) Then
                Stringa = Trim(CCorr.Text)
                CCorr.Text = Stringa
                sql = " UPDATE  BancheSedi SET ccorrente ='" & Replace(Stringa, "'", "''") & "' WHERE IDConto=" & C_banca
                cn.Execute(sql)
            End If
            TextBox2.Focus()
        End If
    End Sub

    ''' <summary>
    ''' An empty box is prefilled with today's date, which passes the KeyPress check because it
    ''' rejects only dates before today or before Id_DataEsercizio.
    ''' </summary>
    Private Sub TextBox2_Enter(sender As Object, e As EventArgs) Handles TextBox2.Enter
        With TextBox2
            If IsNt(.Text) Then
                .Text = Today
            End If
            .SelectionStart = 0
            .SelectionLength = Len(.Text)
        End With
    End Sub

    Private Sub TextBox2_KeyPress(sender As Object, e As KeyPressEventArgs) Handles TextBox2.KeyPress
        Dim KeyAscii As Short = Asc(e.KeyChar)

        ' Only Enter commits here; unlike the other boxes, Tab is not intercepted.
        If KeyAscii = 13 Then
            e.Handled = True
            ' Val_Data keeps the text as typed, before Formatta_data runs and sets Valida.
            Val_Data = TextBox2.Text
            Formatta_data(TextBox2.Text, Valida)
            ' Text that is still not a date after formatting is cleared, and focus stays in the
            ' box.
            If Not IsDate(TextBox2.Text) Then
                TextBox2.Text = ""
                Exit Sub
            End If
            If Valida = False Then
                TextBox2.SelectionStart = 0
                TextBox2.SelectionLength = Len(TextBox2.Text)
                TextBox2.Focus()
            Else
                'SE DATA < DA BASE IN VARIABILE "WHERE COMPANY" ( DATAESERCIZIO ) O MINORE DELLA DATA ODIERNA
                'PROPONE MESSAGGIO DI ERRORE...CANCELLA IL CONTENUTO DELLA BOX!
                If CDate(TextBox2.Text) < Id_DataEsercizio Or CDate(TextBox2.Text) < Today() Then
                    MsgBox(S_WrongDate())
                    TextBox2.Text = ""
                    Exit Sub
                Else
                    ' The chosen date is passed as both bounds, so ControllaDate checks one day.
                    ' When C_progR is null, 10000001 is passed instead; because da equals a, the
                    ' swapped argument order in that branch gives the same call.
                    Dim da As Date
                    Dim a As Date

                    If Not IsNt(C_progR) Then
                        da = CDate(TextBox2.Text)
                        a = CDate(TextBox2.Text)
                        If ControllaDate(da, a, C_progR, Id_SedeGlobale) = False Then
                            MsgBox(S_WrongDate(), MsgBoxStyle.Critical)
                            TextBox2.Text = ""
                            TextBox2.Focus()
                            Exit Sub
                        End If
                    Else
                        a = CDate(TextBox2.Text)
                        da = CDate(TextBox2.Text)
                        If ControllaDate(a, da, 10000001, Id_SedeGlobale) = False Then
                            MsgBox(S_WrongDate(), MsgBoxStyle.Critical)
                            TextBox2.Text = ""
                            TextBox2.Focus()
                            Exit Sub
                        End If
                    End If
                End If
            End If
            ' Focus moves on only when every check has passed, because each rejection exits
            ' earlier.
            DcProgetto.Focus()
        End If
    End Sub
    ''' <summary>
    ''' Same select-all behaviour as the text boxes, so typing into the project combo replaces its
    ''' current text.
    ''' </summary>
    Private Sub DcProgetto_Enter(sender As Object, e As EventArgs) Handles DcProgetto.Enter
        With DcProgetto
            .SelectionStart = 0
            .SelectionLength = Len(.Text)
        End With
    End Sub
End Class
