' Turns the payslip shown on the form into ledger rows in the partitadoppia table, then saves the
' payslip header in BusteTesta and empties the temporary payslip tables. RegistraStipendi first
' reads the amounts from the form's text boxes and looks up the contact's name. It then clears
' earlier rows of the same transaction number and sede. Through the rrcd4 recordset it appends the
' net-pay row and the combined INPS, INAIL and other-fund rows, followed by cost rows that are
' either lump sums or split across the payslip detail lines by each line's share of the gross pay.
' Values such as N_transizione, Sede_Passaggio, C_Contatto, C_Valuta and C_ProgettoRendiconto are
' only read here, so they must be set before the call. The shared recordsets rrcd0, rrcd4 and
' rrcd24 are opened and closed inside it.
Imports ADODB

Partial Class Gestionebustepagadipendenti_14
    Inherits System.Windows.Forms.Form


    ''' <summary>
    ''' Posts the payslip in a fixed order: contact lookup, removal of the old ledger rows, the
    ''' net-pay row, three combined contribution rows, the cost rows, the Irpef and rounding
    ''' postings, then the BusteTesta header and the clearing of the temporary tables. The labels L0
    ''' to L15 are jump targets that skip a single row when its amount is empty or zero, and they
    ''' never leave this sequence. Every row written to partitadoppia gets the same
    ''' numerotransazione and idsede, which are the two columns the deletes at the start filter on.
    ''' </summary>
    Private Sub RegistraStipendi()

        ' With On Error Resume Next any failing statement is skipped and the next one runs. A text
        ' box that CDbl cannot convert, such as an empty one, therefore leaves its Double at its
        ' initial 0. If an Open fails, the field writes that follow on that recordset fail as well
        ' and are skipped, and no error reaches the caller.
        On Error Resume Next
        Ridimensiona_dettaglio()


        Dim Emo As Double
        Dim EmoNetto As Double
        Dim ArrAtt As Double
        Dim ArrPrec As Double
        Dim InpsDip As Double
        Dim AltriFondiDip As Double
        Dim AltriFondiDat As Double
        Dim InailDat As Double
        Dim Inail As Double
        Dim InpsDat As Double
        Dim TExtra As Double
        Dim ImpInp As Double = 0
        Dim Imponibile As Double
        Dim RipInailDat As Double = 0
        Dim RipInpsDip As Double = 0
        Dim RipartitoEmolumento As Double = 0
        Dim Percentuale As Decimal
        Dim InailDatAppoggio As Double = 0
        Dim InpsDatAppoggio As Double
        Dim AltriFondiDatAppoggio As Double
        Dim Arrot As Decimal


        ' ArrAtt becomes the difference between the current and the previous rounding amounts,
        ' rounded to cents. Example: ArrAttuale 0.37 and ArrPrecedente 0.12 give 0.25, and that
        ' value is handed to Registra_arrotondamento near the end of the method.
        ArrAtt = CDbl(Me.ArrAttuale.Text)
        ArrPrec = CDbl(Me.ArrPrecedente.Text)
        ArrAtt = ArrAtt - ArrPrec
        ArrAtt = Math.Round(ArrAtt, 2)

        ' Each pair such as InpsDip and InpsDat is kept as two values. The combined rows below
        ' post the sum of the pair, while the cost rows use only InailDat, InpsDat and
        ' AltriFondiDat. TExtra stays 0 and is written only to the Donazione column of the header.
        EmoNetto = CDbl(Me.EmolumentoNetto.Text) + 0
        AltriFondiDip = CDbl(Me.AltriFondiDipendente.Text) + 0
        AltriFondiDat = CDbl(Me.AltriFondiDatore.Text) + 0
        InailDat = CDbl(Me.InailDatore.Text) + 0
        Inail = CDbl(Me.InailDipendente.Text) + 0
        InpsDip = CDbl(Me.InpsDipendente.Text) + 0
        InpsDat = CDbl(Me.InpsDatore.Text) + 0
        TExtra = 0
        Emo = CDbl(Me.Emolumentolordo.Text) + 0
        Imponibile = CDbl(Me.TotaleImponibile.Text) + 0

        ' The contact record supplies collaboratore, which goes into the INPS, INAIL and
        ' other-fund descriptions, and the type id, which is stored in both TipoCollaboratore and
        ' TipoAnagrafica. rrcd0 is closed straight after the read so the same recordset can be
        ' reopened on the payslip detail below. The contact id is joined directly into the SQL
        ' text.
        sql = "select * from contatti where idcontatto = "
        sql = sql & C_Contatto
        rrcd0.Open(sql, cn, CursorTypeEnum.adOpenKeyset, LockTypeEnum.adLockPessimistic)

        rrcd0.MoveFirst()
        collaboratore = rrcd0.Fields("nomesocietà").Value
        TipoCollaboratore = rrcd0.Fields("idtipoanagrafica").Value
        TipoAnagrafica = TipoCollaboratore
        rrcd0.Close()

        ' C_SedeCompetenza is replaced by the value from Sede_progetto only when IsNothing.IsNt
        ' returns False for C_ProgettoRendiconto and the value is greater than 10000001. At
        ' exactly 10000001, or below, the current C_SedeCompetenza is kept. This has to run before
        ' any row is written, because every row copies C_SedeCompetenza into idsedecompetenza.
        If IsNothing.IsNt(C_ProgettoRendiconto) = False Then

            If C_ProgettoRendiconto > 1.0000001E+07 Then
                C_SedeCompetenza = Sede_progetto(C_ProgettoRendiconto)
            End If

        End If

        ' rrcd0 now holds the detail lines of payslip Id_Busta and stays open until after the
        ' allocation loop. Whether it is empty decides, at L12, between lump-sum cost rows and
        ' rows split per detail line.
        sql = "Select * from BusteDettaglio where idbusta=" & Id_Busta
        rrcd0.Open(sql, cn, CursorTypeEnum.adOpenKeyset, LockTypeEnum.adLockPessimistic)

        ' Rows of this transaction and sede that do not have a positive idcontatto are deleted
        ' outright. Rows with a positive idcontatto are handled next, where only the first by
        ' idtransazione is kept. That kept row is what the rrcd4 query below can find and
        ' overwrite with the net-pay amounts instead of adding a second one.
        sql = "delete from partitadoppia where NumeroTransazione = " & N_transizione
        sql = sql & vbCrLf & " and idsede = " & Sede_Passaggio
        sql = sql & vbCrLf & " and ((not idcontatto > 0)  ) "
        EseguiSqlComm(sql)

        On Error Resume Next
        sql = "select * from partitadoppia where NumeroTransazione = " & N_transizione
        sql = sql & vbCrLf & " and idsede = " & Sede_Passaggio
        sql = sql & vbCrLf & " and idcontatto > 0 "
        sql = sql & vbCrLf & " order by idtransazione "

        ' rc2 is a second reference to the rrcd4 Recordset object, not a copy. Opening and closing
        ' rc2 therefore opens and closes rrcd4 itself, which leaves rrcd4 closed and ready to be
        ' reopened on PartitaDoppia below.
        Dim rc2 As Recordset
        rc2 = rrcd4

        rc2.Open(sql, cn, CursorTypeEnum.adOpenKeyset, LockTypeEnum.adLockPessimistic)

        ' The first row in idtransazione order is stepped over, and every later row is deleted one
        ' at a time. On an empty result MoveFirst raises an error that Resume Next skips, and EOF
        ' is already True, so no delete happens.
        rc2.MoveFirst()
        If rc2.EOF = False Then
            rc2.MoveNext()
            While rc2.EOF = False
                rc2.Delete()
                rc2.MoveNext()
            End While
        End If

        rc2.Close()

        rc2 = Nothing

        ' All cofinancer rows of this transaction and sede are deleted with no condition on the
        ' contact; this method writes none back.
        sql = "delete from partitadoppiacofinanziatori where NumeroTransazione = " & N_transizione
        sql = sql & vbCrLf & " and idsede = " & Sede_Passaggio
        EseguiSqlComm(sql)


        On Error Resume Next
        TblOutput = "Select * from PartitaDoppia where NumeroTransazione =" & N_transizione & " and idsede = " & Sede_Passaggio
        ' If the query finds rows, rrcd4 sits on the first one and the net-pay values below
        ' overwrite it. If it finds none, AddNew starts a new row. In both cases the row is handed
        ' to Cn_rcd1Update once its amounts are set.
        rrcd4.Open(TblOutput, cn, CursorTypeEnum.adOpenKeyset, LockTypeEnum.adLockPessimistic)
        If rrcd4.EOF Then
            rrcd4.AddNew()
        End If

        Dim descrizione As String

        ' Unlike the later descriptions, which test the length first, this one is cut straight to
        ' its first 60 characters with Strings.Left.
        descrizione = "Emolumento " & DataCombo1.Text & " " & Databusta.Text

        descrizione = Strings.Left(descrizione, 60)

        rrcd4.Fields("idsedecompetenza").Value = C_SedeCompetenza
        rrcd4.Fields("idsedeamm").Value = C_SedeAmm
        rrcd4.Fields("dataTransazione").Value = Databusta.Text

        rrcd4.Fields("Description").Value = descrizione
        rrcd4.Fields("Ref_Nr").Value = ""

        ' NrPr.Text is a String, and IsDBNull returns False for any String, so the NrPr column is
        ' written on this row and on every row below.
        If IsDBNull(NrPr.Text) = False Then
            rrcd4.Fields("NrPr").Value = NrPr.Text
        End If

        rrcd4.Fields("idconto").Value = C_Conto
        ' IdGruppo and idprogetto are both derived from the account through Conto_Collegato and
        ' Progetto_Collegato, so idconto must be set first. On this net-pay row idContatto is
        ' C_Contatto whatever F_Anagrafica returns. The contribution and cost rows below start at
        ' 0 and take C_Contatto only when F_Anagrafica returns True for their account.
        rrcd4.Fields("IdGruppo").Value = Conto_Collegato(rrcd4.Fields("idconto").Value)
        rrcd4.Fields("idprogetto").Value = Progetto_Collegato(rrcd4.Fields("idconto").Value)
        rrcd4.Fields("idContatto").Value = C_Contatto
        If F_Anagrafica(rrcd4.Fields("idconto").Value) Then
            rrcd4.Fields("idContatto").Value = C_Contatto
        End If
        rrcd4.Fields("DataReport").Value = Me.DataReport.Text

        If F_Anagrafica(rrcd4.Fields("idconto").Value) Then
            rrcd4.Fields("idContatto").Value = C_Contatto
        End If


        ' All four amount columns are cleared first because only one of eurodepositi and
        ' europrelievi is filled below. Without this, an existing row being overwritten could keep
        ' a stale amount in the other column.
        rrcd4.Fields("importodepositi").Value = 0
        rrcd4.Fields("importoprelievi").Value = 0
        rrcd4.Fields("eurodepositi").Value = 0
        rrcd4.Fields("europrelievi").Value = 0

        ' When Combo1 reads Debito the net amount goes to europrelievi, and any other text puts it
        ' in eurodepositi. The two checks that follow move a negative amount to the other column
        ' as a positive one. Example: EmoNetto -50 with Debito gives europrelievi -50, then
        ' eurodepositi 50 and europrelievi 0. The second check then sees 50 and changes nothing.
        ' Every row below uses the same pair of checks.
        If Combo1.Text = "Debito" Then
            rrcd4.Fields("europrelievi").Value = EmoNetto
        Else
            rrcd4.Fields("eurodepositi").Value = EmoNetto
        End If
        If rrcd4.Fields("europrelievi").Value < 0 Then
            rrcd4.Fields("eurodepositi").Value = rrcd4.Fields("europrelievi").Value * (-1)
            rrcd4.Fields("europrelievi").Value = 0
        End If
        If rrcd4.Fields("eurodepositi").Value < 0 Then
            rrcd4.Fields("europrelievi").Value = rrcd4.Fields("eurodepositi").Value * (-1)
            rrcd4.Fields("eurodepositi").Value = 0
        End If


        rrcd4.Fields("IdValuta").Value = C_Valuta

        rrcd4.Fields("idsede").Value = Sede_Passaggio
        rrcd4.Fields("numerotransazione").Value = N_transizione
        rrcd4.Fields("idprogettorendiconto").Value = Me.C_ProgettoRendiconto
        rrcd4.Fields("idprogettoadmin").Value = 0
        ' Badge is written only for accounts where F_UsaBadge returns True. On other accounts, a
        ' row being overwritten keeps whatever Badge value it already had.
        If F_UsaBadge(rrcd4.Fields("idconto").Value) Then
            rrcd4.Fields("Badge").Value = F_Badge(C_Contatto)
        End If


        On Error Resume Next
        rrcd4.Fields("DValuta").Value = 0
        rrcd4.Fields("AValuta").Value = 0
        ' importodepositi and importoprelievi copy the euro amounts only when IdValuta is 1001.
        ' For any other currency id they stay at the 0 set above. DValuta and AValuta end up as
        ' those import amounts multiplied by 0, which is 0 for numeric amounts. Every row written
        ' below closes with this same block.
        If rrcd4.Fields("IdValuta").Value = 1001 Then
            rrcd4.Fields("importodepositi").Value = rrcd4.Fields("eurodepositi").Value
            rrcd4.Fields("importoprelievi").Value = rrcd4.Fields("europrelievi").Value
        End If

        rrcd4.Fields("DValuta").Value = rrcd4.Fields("importodepositi").Value * 0
        rrcd4.Fields("AValuta").Value = rrcd4.Fields("importoprelievi").Value * 0

        ' Each row is handed to Cn_rcd1Update before the next AddNew. AddNew moves the cursor to a
        ' fresh record, so every field has to be set again on each new row.
        Cn_rcd1Update(rrcd4)

        ' The combined INPS row carries InpsDip plus InpsDat on the account from FF_InpsP. It goes
        ' on the same side as the net pay, which is europrelievi when Combo1 reads Debito. It is
        ' skipped when IsNothing.IsNt returns True for the sum. Example: InpsDip 92.50 and InpsDat
        ' 300 post 392.50.
        If IsNothing.IsNt(InpsDip + InpsDat) = True Then
            GoTo L10
        End If

        rrcd4.AddNew()
        rrcd4.Fields("idsedecompetenza").Value = C_SedeCompetenza
        rrcd4.Fields("idsedeamm").Value = C_SedeAmm
        rrcd4.Fields("dataTransazione").Value = Databusta.Text

        ' A description of 61 characters or more is cut to its first 60 with Mid, and a shorter
        ' one is stored whole. The same test guards every description built from collaboratore and
        ' DataReport.
        descrizione = "INPS  " & collaboratore & "  " & DataReport.Text
        If Len(descrizione) < 61 Then
            rrcd4.Fields("Description").Value = descrizione
        Else
            rrcd4.Fields("Description").Value = Mid(descrizione, 1, 60)
        End If


        rrcd4.Fields("Ref_Nr").Value = ""
        If IsDBNull(NrPr.Text) = False Then
            rrcd4.Fields("NrPr").Value = NrPr.Text
        End If
        rrcd4.Fields("idconto").Value = FF_InpsP(C_Contatto)
        rrcd4.Fields("IdGruppo").Value = Conto_Collegato(rrcd4.Fields("idconto").Value)
        rrcd4.Fields("idprogetto").Value = Progetto_Collegato(rrcd4.Fields("idconto").Value)
        rrcd4.Fields("idprogetto").Value = Progetto_Collegato(rrcd4.Fields("idconto").Value)
        rrcd4.Fields("idContatto").Value = 0
        If F_Anagrafica(rrcd4.Fields("idconto").Value) Then
            rrcd4.Fields("idContatto").Value = C_Contatto
        End If
        rrcd4.Fields("DataReport").Value = Me.DataReport.Text

        If F_Anagrafica(rrcd4.Fields("idconto").Value) Then
            rrcd4.Fields("idContatto").Value = C_Contatto
        End If


        rrcd4.Fields("importodepositi").Value = 0
        rrcd4.Fields("importoprelievi").Value = 0
        rrcd4.Fields("eurodepositi").Value = 0
        rrcd4.Fields("europrelievi").Value = 0

        If Combo1.Text = "Debito" Then
            rrcd4.Fields("europrelievi").Value = InpsDip + InpsDat
        Else
            rrcd4.Fields("eurodepositi").Value = InpsDip + InpsDat
        End If
        If rrcd4.Fields("europrelievi").Value < 0 Then
            rrcd4.Fields("eurodepositi").Value = rrcd4.Fields("europrelievi").Value * (-1)
            rrcd4.Fields("europrelievi").Value = 0
        End If
        If rrcd4.Fields("eurodepositi").Value < 0 Then
            rrcd4.Fields("europrelievi").Value = rrcd4.Fields("eurodepositi").Value * (-1)
            rrcd4.Fields("eurodepositi").Value = 0
        End If


        rrcd4.Fields("IdValuta").Value = C_Valuta

        rrcd4.Fields("idsede").Value = Sede_Passaggio
        rrcd4.Fields("numerotransazione").Value = N_transizione
        rrcd4.Fields("idprogettorendiconto").Value = Me.C_ProgettoRendiconto
        rrcd4.Fields("idprogettoadmin").Value = 0
        If F_UsaBadge(rrcd4.Fields("idconto").Value) Then
            rrcd4.Fields("Badge").Value = F_Badge(C_Contatto)
        End If


        rrcd4.Fields("DValuta").Value = 0
        rrcd4.Fields("AValuta").Value = 0
        If rrcd4.Fields("IdValuta").Value = 1001 Then
            rrcd4.Fields("importodepositi").Value = rrcd4.Fields("eurodepositi").Value
            rrcd4.Fields("importoprelievi").Value = rrcd4.Fields("europrelievi").Value
        End If

        rrcd4.Fields("DValuta").Value = rrcd4.Fields("importodepositi").Value * 0
        rrcd4.Fields("AValuta").Value = rrcd4.Fields("importoprelievi").Value * 0

        Cn_rcd1Update(rrcd4)

L10:

        ' The combined INAIL row follows the INPS pattern with Inail plus InailDat on the
        ' FF_InailP account. It is skipped under the same IsNothing.IsNt test on the sum, and the
        ' next label then handles the other funds.
        If IsNothing.IsNt(Inail + InailDat) = True Then
            GoTo L11
        End If

        rrcd4.AddNew()
        rrcd4.Fields("idsedecompetenza").Value = C_SedeCompetenza
        rrcd4.Fields("idsedeamm").Value = C_SedeAmm
        rrcd4.Fields("dataTransazione").Value = Databusta.Text

        descrizione = "INAIL " & collaboratore & "  " & DataReport.Text
        If Len(descrizione) < 61 Then
            rrcd4.Fields("Description").Value = descrizione
        Else
            rrcd4.Fields("Description").Value = Mid(descrizione, 1, 60)
        End If

        rrcd4.Fields("Ref_Nr").Value = ""
        If IsDBNull(NrPr.Text) = False Then
            rrcd4.Fields("NrPr").Value = NrPr.Text
        End If
        rrcd4.Fields("idconto").Value = FF_InailP(C_Contatto)
        rrcd4.Fields("IdGruppo").Value = Conto_Collegato(rrcd4.Fields("idconto").Value)
        rrcd4.Fields("idprogetto").Value = Progetto_Collegato(rrcd4.Fields("idconto").Value)
        rrcd4.Fields("idContatto").Value = 0
        If F_Anagrafica(rrcd4.Fields("idconto").Value) Then
            rrcd4.Fields("idContatto").Value = C_Contatto
        End If
        rrcd4.Fields("DataReport").Value = Me.DataReport.Text


        rrcd4.Fields("importodepositi").Value = 0
        rrcd4.Fields("importoprelievi").Value = 0
        rrcd4.Fields("eurodepositi").Value = 0
        rrcd4.Fields("europrelievi").Value = 0

        If Combo1.Text = "Debito" Then
            rrcd4.Fields("europrelievi").Value = Inail + InailDat
        Else
            rrcd4.Fields("eurodepositi").Value = Inail + InailDat
        End If
        If rrcd4.Fields("europrelievi").Value < 0 Then
            rrcd4.Fields("eurodepositi").Value = rrcd4.Fields("europrelievi").Value * (-1)
            rrcd4.Fields("europrelievi").Value = 0
        End If
        If rrcd4.Fields("eurodepositi").Value < 0 Then
            rrcd4.Fields("europrelievi").Value = rrcd4.Fields("eurodepositi").Value * (-1)
            rrcd4.Fields("eurodepositi").Value = 0
        End If


        rrcd4.Fields("IdValuta").Value = C_Valuta

        rrcd4.Fields("idsede").Value = Sede_Passaggio
        rrcd4.Fields("numerotransazione").Value = N_transizione
        rrcd4.Fields("idprogettorendiconto").Value = Me.C_ProgettoRendiconto
        rrcd4.Fields("idprogettoadmin").Value = 0
        If F_UsaBadge(rrcd4.Fields("idconto").Value) Then
            rrcd4.Fields("Badge").Value = F_Badge(C_Contatto)
        End If


        rrcd4.Fields("DValuta").Value = 0
        rrcd4.Fields("AValuta").Value = 0
        If rrcd4.Fields("IdValuta").Value = 1001 Then
            rrcd4.Fields("importodepositi").Value = rrcd4.Fields("eurodepositi").Value
            rrcd4.Fields("importoprelievi").Value = rrcd4.Fields("europrelievi").Value
        End If

        rrcd4.Fields("DValuta").Value = rrcd4.Fields("importodepositi").Value * 0
        rrcd4.Fields("AValuta").Value = rrcd4.Fields("importoprelievi").Value * 0

        Cn_rcd1Update(rrcd4)

L11:

        ' The combined other-fund row posts AltriFondiDip plus AltriFondiDat on the FF_AltriFondiP
        ' account, again on the net-pay side. When the sum is skipped, control reaches L12 with no
        ' row added.
        If IsNothing.IsNt(AltriFondiDip + AltriFondiDat) = True Then
            GoTo L12
        End If

        rrcd4.AddNew()
        rrcd4.Fields("idsedecompetenza").Value = C_SedeCompetenza
        rrcd4.Fields("idsedeamm").Value = C_SedeAmm
        rrcd4.Fields("dataTransazione").Value = Databusta.Text

        descrizione = "AltriFondi  " & collaboratore & "  " & DataReport.Text
        If Len(descrizione) < 61 Then
            rrcd4.Fields("Description").Value = descrizione
        Else
            rrcd4.Fields("Description").Value = Mid(descrizione, 1, 60)
        End If


        rrcd4.Fields("Ref_Nr").Value = ""
        If IsDBNull(NrPr.Text) = False Then
            rrcd4.Fields("NrPr").Value = NrPr.Text
        End If
        rrcd4.Fields("idconto").Value = FF_AltriFondiP(C_Contatto)
        rrcd4.Fields("IdGruppo").Value = Conto_Collegato(rrcd4.Fields("idconto").Value)
        rrcd4.Fields("idprogetto").Value = Progetto_Collegato(rrcd4.Fields("idconto").Value)
        rrcd4.Fields("idContatto").Value = 0
        If F_Anagrafica(rrcd4.Fields("idconto").Value) Then
            rrcd4.Fields("idContatto").Value = C_Contatto
        End If
        rrcd4.Fields("DataReport").Value = Me.DataReport.Text


        rrcd4.Fields("importodepositi").Value = 0
        rrcd4.Fields("importoprelievi").Value = 0
        rrcd4.Fields("eurodepositi").Value = 0
        rrcd4.Fields("europrelievi").Value = 0

        If Combo1.Text = "Debito" Then
            rrcd4.Fields("europrelievi").Value = AltriFondiDip + AltriFondiDat
        Else
            rrcd4.Fields("eurodepositi").Value = AltriFondiDip + AltriFondiDat
        End If
        If rrcd4.Fields("europrelievi").Value < 0 Then
            rrcd4.Fields("eurodepositi").Value = rrcd4.Fields("europrelievi").Value * (-1)
            rrcd4.Fields("europrelievi").Value = 0
        End If
        If rrcd4.Fields("eurodepositi").Value < 0 Then
            rrcd4.Fields("europrelievi").Value = rrcd4.Fields("eurodepositi").Value * (-1)
            rrcd4.Fields("eurodepositi").Value = 0
        End If


        rrcd4.Fields("IdValuta").Value = C_Valuta

        rrcd4.Fields("idsede").Value = Sede_Passaggio
        rrcd4.Fields("numerotransazione").Value = N_transizione
        rrcd4.Fields("idprogettorendiconto").Value = Me.C_ProgettoRendiconto
        rrcd4.Fields("idprogettoadmin").Value = 0
        If F_UsaBadge(rrcd4.Fields("idconto").Value) Then
            rrcd4.Fields("Badge").Value = F_Badge(C_Contatto)
        End If


        rrcd4.Fields("DValuta").Value = 0
        rrcd4.Fields("AValuta").Value = 0
        If rrcd4.Fields("IdValuta").Value = 1001 Then
            rrcd4.Fields("importodepositi").Value = rrcd4.Fields("eurodepositi").Value
            rrcd4.Fields("importoprelievi").Value = rrcd4.Fields("europrelievi").Value
        End If

        rrcd4.Fields("DValuta").Value = rrcd4.Fields("importodepositi").Value * 0
        rrcd4.Fields("AValuta").Value = rrcd4.Fields("importoprelievi").Value * 0

        Cn_rcd1Update(rrcd4)

L12:

        ' Lump-sum case: when the payslip has no detail lines, or IsNothing.IsNt returns True for
        ' the gross amount Emo, InailDat, InpsDat and AltriFondiDat are each posted whole, in that
        ' order. They go on the accounts from FF_InailE, FF_InpsE and FF_IdAltriFondiE. Here the
        ' test is an equality with 0, so only a zero amount adds no row. This branch writes no row
        ' for the gross pay itself.
        If rrcd0.EOF Or IsNothing.IsNt(Emo) Then

            If InailDat = 0 Then
                GoTo L13
            End If

            rrcd4.AddNew()
            rrcd4.Fields("idsedecompetenza").Value = C_SedeCompetenza
            rrcd4.Fields("idsedeamm").Value = C_SedeAmm
            rrcd4.Fields("dataTransazione").Value = Databusta.Text

            descrizione = "INAIL " & collaboratore & "  " & DataReport.Text
            If Len(descrizione) < 61 Then
                rrcd4.Fields("Description").Value = descrizione
            Else
                rrcd4.Fields("Description").Value = Mid(descrizione, 1, 60)
            End If
            rrcd4.Fields("Ref_Nr").Value = ""
            If IsDBNull(NrPr.Text) = False Then
                rrcd4.Fields("NrPr").Value = NrPr.Text
            End If
            ' Quantita is set to 1 on this INAIL row and on the per-line INPS rows. The other rows
            ' written by this method leave it unset.
            rrcd4.Fields("Quantita").Value = 1
            rrcd4.Fields("idconto").Value = FF_InailE(C_Contatto)
            rrcd4.Fields("IdGruppo").Value = Conto_Collegato(rrcd4.Fields("idconto").Value)
            rrcd4.Fields("idprogetto").Value = Progetto_Collegato(rrcd4.Fields("idconto").Value)
            rrcd4.Fields("idContatto").Value = 0
            If F_Anagrafica(rrcd4.Fields("idconto").Value) Then
                rrcd4.Fields("idContatto").Value = C_Contatto
            End If
            rrcd4.Fields("DataReport").Value = Me.DataReport.Text

            rrcd4.Fields("importodepositi").Value = 0
            rrcd4.Fields("importoprelievi").Value = 0
            rrcd4.Fields("eurodepositi").Value = 0
            rrcd4.Fields("europrelievi").Value = 0

            ' These cost rows go on the side opposite to the net-pay and combined rows, so with
            ' Debito the amount lands in eurodepositi. Example: InailDat 80 with Debito gives
            ' eurodepositi 80, while the combined INAIL row above put Inail plus InailDat in
            ' europrelievi.
            If Combo1.Text = "Debito" Then
                rrcd4.Fields("eurodepositi").Value = InailDat
            Else
                rrcd4.Fields("europrelievi").Value = InailDat
            End If
            If rrcd4.Fields("europrelievi").Value < 0 Then
                rrcd4.Fields("eurodepositi").Value = rrcd4.Fields("europrelievi").Value * (-1)
                rrcd4.Fields("europrelievi").Value = 0
            End If
            If rrcd4.Fields("eurodepositi").Value < 0 Then
                rrcd4.Fields("europrelievi").Value = rrcd4.Fields("eurodepositi").Value * (-1)
                rrcd4.Fields("eurodepositi").Value = 0
            End If


            rrcd4.Fields("IdValuta").Value = C_Valuta

            rrcd4.Fields("idsede").Value = Sede_Passaggio
            rrcd4.Fields("numerotransazione").Value = N_transizione
            rrcd4.Fields("idprogettorendiconto").Value = Me.C_ProgettoRendiconto
            rrcd4.Fields("idprogettoadmin").Value = 0
            If F_UsaBadge(rrcd4.Fields("idconto").Value) Then
                rrcd4.Fields("Badge").Value = F_Badge(C_Contatto)
            End If

            rrcd4.Fields("DValuta").Value = 0
            rrcd4.Fields("AValuta").Value = 0
            If rrcd4.Fields("IdValuta").Value = 1001 Then
                rrcd4.Fields("importodepositi").Value = rrcd4.Fields("eurodepositi").Value
                rrcd4.Fields("importoprelievi").Value = rrcd4.Fields("europrelievi").Value
            End If

            rrcd4.Fields("DValuta").Value = rrcd4.Fields("importodepositi").Value * 0
            rrcd4.Fields("AValuta").Value = rrcd4.Fields("importoprelievi").Value * 0

            Cn_rcd1Update(rrcd4)

L13:

            ' Same shape as the INAIL row above, but for InpsDat on the FF_InpsE account. A zero
            ' InpsDat jumps to L14.
            If InpsDat = 0 Then
                GoTo L14
            End If

            rrcd4.AddNew()
            rrcd4.Fields("idsedecompetenza").Value = C_SedeCompetenza
            rrcd4.Fields("idsedeamm").Value = C_SedeAmm
            rrcd4.Fields("dataTransazione").Value = Databusta.Text

            descrizione = "INPS  " & collaboratore & "  " & DataReport.Text
            If Len(descrizione) < 61 Then
                rrcd4.Fields("Description").Value = descrizione
            Else
                rrcd4.Fields("Description").Value = Mid(descrizione, 1, 60)
            End If


            rrcd4.Fields("Ref_Nr").Value = ""
            If IsDBNull(NrPr.Text) = False Then
                rrcd4.Fields("NrPr").Value = NrPr.Text
            End If
            rrcd4.Fields("idconto").Value = FF_InpsE(C_Contatto)
            rrcd4.Fields("IdGruppo").Value = Conto_Collegato(rrcd4.Fields("idconto").Value)
            rrcd4.Fields("idprogetto").Value = Progetto_Collegato(rrcd4.Fields("idconto").Value)
            rrcd4.Fields("idContatto").Value = 0
            If F_Anagrafica(rrcd4.Fields("idconto").Value) Then
                rrcd4.Fields("idContatto").Value = C_Contatto
            End If
            rrcd4.Fields("DataReport").Value = Me.DataReport.Text


            rrcd4.Fields("importodepositi").Value = 0
            rrcd4.Fields("importoprelievi").Value = 0
            rrcd4.Fields("eurodepositi").Value = 0
            rrcd4.Fields("europrelievi").Value = 0

            If Combo1.Text = "Debito" Then
                rrcd4.Fields("eurodepositi").Value = InpsDat
            Else
                rrcd4.Fields("europrelievi").Value = InpsDat
            End If
            If rrcd4.Fields("europrelievi").Value < 0 Then
                rrcd4.Fields("eurodepositi").Value = rrcd4.Fields("europrelievi").Value * (-1)
                rrcd4.Fields("europrelievi").Value = 0
            End If
            If rrcd4.Fields("eurodepositi").Value < 0 Then
                rrcd4.Fields("europrelievi").Value = rrcd4.Fields("eurodepositi").Value * (-1)
                rrcd4.Fields("eurodepositi").Value = 0
            End If

            rrcd4.Fields("IdValuta").Value = C_Valuta

            rrcd4.Fields("idsede").Value = Sede_Passaggio
            rrcd4.Fields("numerotransazione").Value = N_transizione
            rrcd4.Fields("idprogettorendiconto").Value = Me.C_ProgettoRendiconto
            rrcd4.Fields("idprogettoadmin").Value = 0
            If F_UsaBadge(rrcd4.Fields("idconto").Value) Then
                rrcd4.Fields("Badge").Value = F_Badge(C_Contatto)
            End If


            rrcd4.Fields("DValuta").Value = 0
            rrcd4.Fields("AValuta").Value = 0
            If rrcd4.Fields("IdValuta").Value = 1001 Then
                rrcd4.Fields("importodepositi").Value = rrcd4.Fields("eurodepositi").Value
                rrcd4.Fields("importoprelievi").Value = rrcd4.Fields("europrelievi").Value
            End If

            rrcd4.Fields("DValuta").Value = rrcd4.Fields("importodepositi").Value * 0
            rrcd4.Fields("AValuta").Value = rrcd4.Fields("importoprelievi").Value * 0

            Cn_rcd1Update(rrcd4)

L14:

            ' Last lump-sum row: AltriFondiDat on the FF_IdAltriFondiE account. Its description
            ' starts with Altri Fondi written with a space, unlike the AltriFondi text used on the
            ' other rows.
            If AltriFondiDat = 0 Then
                GoTo L15
            End If

            rrcd4.AddNew()
            rrcd4.Fields("idsedecompetenza").Value = C_SedeCompetenza
            rrcd4.Fields("idsedeamm").Value = C_SedeAmm
            rrcd4.Fields("dataTransazione").Value = Databusta.Text

            descrizione = "Altri Fondi  " & collaboratore & "  " & DataReport.Text
            If Len(descrizione) < 61 Then
                rrcd4.Fields("Description").Value = descrizione
            Else
                rrcd4.Fields("Description").Value = Mid(descrizione, 1, 60)
            End If


            rrcd4.Fields("Ref_Nr").Value = ""
            If IsDBNull(NrPr.Text) = False Then
                rrcd4.Fields("NrPr").Value = NrPr.Text
            End If
            rrcd4.Fields("idconto").Value = FF_IdAltriFondiE(C_Contatto)
            rrcd4.Fields("IdGruppo").Value = Conto_Collegato(rrcd4.Fields("idconto").Value)
            rrcd4.Fields("idprogetto").Value = Progetto_Collegato(rrcd4.Fields("idconto").Value)
            rrcd4.Fields("idContatto").Value = 0
            If F_Anagrafica(rrcd4.Fields("idconto").Value) Then
                rrcd4.Fields("idContatto").Value = C_Contatto
            End If
            rrcd4.Fields("DataReport").Value = Me.DataReport.Text

            rrcd4.Fields("importodepositi").Value = 0
            rrcd4.Fields("importoprelievi").Value = 0
            rrcd4.Fields("eurodepositi").Value = 0
            rrcd4.Fields("europrelievi").Value = 0

            If Combo1.Text = "Debito" Then
                rrcd4.Fields("eurodepositi").Value = AltriFondiDat
            Else
                rrcd4.Fields("europrelievi").Value = AltriFondiDat
            End If
            If rrcd4.Fields("europrelievi").Value < 0 Then
                rrcd4.Fields("eurodepositi").Value = rrcd4.Fields("europrelievi").Value * (-1)
                rrcd4.Fields("europrelievi").Value = 0
            End If
            If rrcd4.Fields("eurodepositi").Value < 0 Then
                rrcd4.Fields("europrelievi").Value = rrcd4.Fields("eurodepositi").Value * (-1)
                rrcd4.Fields("eurodepositi").Value = 0
            End If


            rrcd4.Fields("IdValuta").Value = C_Valuta

            rrcd4.Fields("idsede").Value = Sede_Passaggio
            rrcd4.Fields("numerotransazione").Value = N_transizione
            rrcd4.Fields("idprogettorendiconto").Value = Me.C_ProgettoRendiconto
            rrcd4.Fields("idprogettoadmin").Value = 0
            If F_UsaBadge(rrcd4.Fields("idconto").Value) Then
                rrcd4.Fields("Badge").Value = F_Badge(C_Contatto)
            End If


            rrcd4.Fields("DValuta").Value = 0
            rrcd4.Fields("AValuta").Value = 0
            If rrcd4.Fields("IdValuta").Value = 1001 Then
                rrcd4.Fields("importodepositi").Value = rrcd4.Fields("eurodepositi").Value
                rrcd4.Fields("importoprelievi").Value = rrcd4.Fields("europrelievi").Value
            End If

            rrcd4.Fields("DValuta").Value = rrcd4.Fields("importodepositi").Value * 0
            rrcd4.Fields("AValuta").Value = rrcd4.Fields("importoprelievi").Value * 0

            Cn_rcd1Update(rrcd4)

L15:

        Else


            ' Split case: each detail line adds one cost row. Depending on the amounts it can also
            ' add an INAIL, an INPS and an other-fund row, each carrying that line's share of the
            ' whole InailDat, InpsDat or AltriFondiDat. Percentuale, RipartitoEmolumento and the
            ' running totals are declared outside the loop, so their values carry over from one
            ' line to the next.
            rrcd0.MoveFirst()

            While rrcd0.EOF = False

                ' A row whose eurodepositi is not numeric, or is empty by IsNothing.IsNt, adds no
                ' cost row and no contribution rows.
                If IsNumeric(rrcd0.Fields("eurodepositi").Value) = False Or IsNothing.IsNt(rrcd0.Fields("eurodepositi").Value) = True Then
                    GoTo L2
                Else

                    If IsNothing.IsNt(rrcd0.Fields("eurodepositi").Value) Then
                        GoTo L0
                    End If
                    ' The share is the line's eurodepositi taken as a percentage of Emo. Example:
                    ' Emo 2000 and a line of 500 give Percentuale 25. InailDat 80 then yields an
                    ' INAIL share of 20.
                    Percentuale = (rrcd0.Fields("eurodepositi").Value * 100) / Emo

                    ' The cost row copies the detail line's Ref_Nr, idconto and idprogettoadmin.
                    ' It also copies the description, falling back to Emolumento plus the
                    ' DataCombo1 text when IsNothing.IsNt returns True for it. Its amount is the
                    ' line's own eurodepositi, posted on the same side as the lump-sum rows:
                    ' eurodepositi when Combo1 reads Debito.
                    rrcd4.AddNew()

                    rrcd4.Fields("idsedecompetenza").Value = C_SedeCompetenza
                    rrcd4.Fields("idsedeamm").Value = C_SedeAmm
                    rrcd4.Fields("dataTransazione").Value = Databusta.Text

                    If IsNothing.IsNt(rrcd0.Fields("Description").Value) = False Then
                        rrcd4.Fields("Description").Value = rrcd0.Fields("Description").Value
                    Else
                        rrcd4.Fields("Description").Value = "Emolumento " & DataCombo1.Text
                    End If


                    rrcd4.Fields("Ref_Nr").Value = rrcd0.Fields("Ref_Nr").Value
                    If IsDBNull(NrPr.Text) = False Then
                        rrcd4.Fields("NrPr").Value = NrPr.Text
                    End If
                    rrcd4.Fields("idconto").Value = rrcd0.Fields("idconto").Value
                    rrcd4.Fields("IdGruppo").Value = Conto_Collegato(rrcd4.Fields("idconto").Value)
                    rrcd4.Fields("idprogetto").Value = Progetto_Collegato(rrcd4.Fields("idconto").Value)
                    rrcd4.Fields("idContatto").Value = 0
                    If F_Anagrafica(rrcd4.Fields("idconto").Value) Then
                        rrcd4.Fields("idContatto").Value = C_Contatto
                    End If
                    rrcd4.Fields("DataReport").Value = Me.DataReport.Text

                    rrcd4.Fields("importodepositi").Value = 0
                    rrcd4.Fields("importoprelievi").Value = 0
                    rrcd4.Fields("eurodepositi").Value = 0
                    rrcd4.Fields("europrelievi").Value = 0
                    If Combo1.Text = "Debito" Then
                        rrcd4.Fields("eurodepositi").Value = rrcd0.Fields("eurodepositi").Value
                    Else
                        rrcd4.Fields("europrelievi").Value = rrcd0.Fields("eurodepositi").Value
                    End If


                    If rrcd4.Fields("europrelievi").Value < 0 Then
                        rrcd4.Fields("eurodepositi").Value = rrcd4.Fields("europrelievi").Value * (-1)
                        rrcd4.Fields("europrelievi").Value = 0
                    End If
                    If rrcd4.Fields("eurodepositi").Value < 0 Then
                        rrcd4.Fields("europrelievi").Value = rrcd4.Fields("eurodepositi").Value * (-1)
                        rrcd4.Fields("eurodepositi").Value = 0
                    End If

                    rrcd4.Fields("IdValuta").Value = C_Valuta

                    rrcd4.Fields("idsede").Value = Sede_Passaggio
                    rrcd4.Fields("numerotransazione").Value = N_transizione
                    rrcd4.Fields("idprogettorendiconto").Value = Me.C_ProgettoRendiconto
                    rrcd4.Fields("idprogettoadmin").Value = 0
                    rrcd4.Fields("idprogettoadmin").Value = rrcd0.Fields("idprogettoadmin").Value

                    If F_UsaBadge(rrcd4.Fields("idconto").Value) Then
                        rrcd4.Fields("Badge").Value = F_Badge(C_Contatto)
                    End If


                    rrcd4.Fields("DValuta").Value = 0
                    rrcd4.Fields("AValuta").Value = 0
                    If rrcd4.Fields("IdValuta").Value = 1001 Then
                        rrcd4.Fields("importodepositi").Value = rrcd4.Fields("eurodepositi").Value
                        rrcd4.Fields("importoprelievi").Value = rrcd4.Fields("europrelievi").Value
                    End If

                    rrcd4.Fields("DValuta").Value = rrcd4.Fields("importodepositi").Value * 0
                    rrcd4.Fields("AValuta").Value = rrcd4.Fields("importoprelievi").Value * 0

                    Cn_rcd1Update(rrcd4)

                    ' RipartitoEmolumento grows before the INAIL, INPS and other-fund rows of the
                    ' same detail row are written. So on the row that brings the total to 100,
                    ' taken to two decimals, those rows already take the remainder. Shares that
                    ' sum to 99.99 or 100.01 never trigger the remainder.
                    RipartitoEmolumento = RipartitoEmolumento + Percentuale
                    If Math.Round(RipartitoEmolumento, 2) = 100 Then RipartitoEmolumento = 100

                End If

' When IsNothing.IsNt returns True for Percentuale the whole amount, that is 100 percent, is used.
' The same check repeats before the INPS and other-fund rows.
L0:
                If IsNothing.IsNt(Percentuale) Then
                    Percentuale = 100
                End If

                ' The INAIL share row is skipped when IsNothing.IsNt returns True for InailDat
                ' times Percentuale, which moves on to the INPS share.
                If IsNothing.IsNt(InailDat * Percentuale) = True Then
                    GoTo L00
                End If

                rrcd4.AddNew()
                rrcd4.Fields("idsedecompetenza").Value = C_SedeCompetenza
                rrcd4.Fields("idsedeamm").Value = C_SedeAmm
                rrcd4.Fields("dataTransazione").Value = Databusta.Text

                descrizione = "INAIL " & collaboratore & "  " & DataReport.Text
                If Len(descrizione) < 61 Then
                    rrcd4.Fields("Description").Value = descrizione
                Else
                    rrcd4.Fields("Description").Value = Mid(descrizione, 1, 60)
                End If
                rrcd4.Fields("Ref_Nr").Value = ""
                If IsDBNull(NrPr.Text) = False Then
                    rrcd4.Fields("NrPr").Value = NrPr.Text
                End If
                ' When C_ProgettoRendiconto equals 10000001 the share goes on the FF_InailE
                ' account, with the group linked to that account. For any other value it stays on
                ' the detail line's own account, and only the group comes from FF_GInailE. The
                ' INPS and other-fund rows below choose the same way, with their own functions.
                If C_ProgettoRendiconto = 10000001 Then
                    rrcd4.Fields("idconto").Value = FF_InailE(C_Contatto)
                    rrcd4.Fields("IdGruppo").Value = Conto_Collegato(rrcd4.Fields("idconto").Value)
                Else
                    rrcd4.Fields("idconto").Value = rrcd0.Fields("idconto").Value
                    rrcd4.Fields("IdGruppo").Value = FF_GInailE(C_Contatto)
                End If
                rrcd4.Fields("idprogetto").Value = Progetto_Collegato(rrcd4.Fields("idconto").Value)
                rrcd4.Fields("idContatto").Value = 0
                If F_Anagrafica(rrcd4.Fields("idconto").Value) Then
                    rrcd4.Fields("idContatto").Value = C_Contatto
                End If
                rrcd4.Fields("DataReport").Value = Me.DataReport.Text

                rrcd4.Fields("importodepositi").Value = 0
                rrcd4.Fields("importoprelievi").Value = 0
                rrcd4.Fields("eurodepositi").Value = 0
                rrcd4.Fields("europrelievi").Value = 0

                ' Each share is rounded to cents. Once RipartitoEmolumento has been set to 100,
                ' the share is instead what remains of InailDat after the shares already posted.
                ' Example: InailDat 100 over three equal lines gives 33.33, then 33.33, then 100 -
                ' 66.66 = 33.34, so the three rows add up to exactly 100.
                InailDatAppoggio = Math.Round((InailDat * Percentuale) / 100, 2)
                If RipartitoEmolumento = 100 Then

                    InailDatAppoggio = InailDat - RipInailDat

                End If

                If Combo1.Text = "Debito" Then
                    rrcd4.Fields("eurodepositi").Value = InailDatAppoggio
                Else
                    rrcd4.Fields("europrelievi").Value = InailDatAppoggio
                End If
                If rrcd4.Fields("europrelievi").Value < 0 Then
                    rrcd4.Fields("eurodepositi").Value = rrcd4.Fields("europrelievi").Value * (-1)
                    rrcd4.Fields("europrelievi").Value = 0
                End If
                If rrcd4.Fields("eurodepositi").Value < 0 Then
                    rrcd4.Fields("europrelievi").Value = rrcd4.Fields("eurodepositi").Value * (-1)
                    rrcd4.Fields("eurodepositi").Value = 0
                End If
                'Totale Inail Datore di lavoro

                RipInailDat = RipInailDat + InailDatAppoggio

                rrcd4.Fields("IdValuta").Value = C_Valuta

                rrcd4.Fields("idsede").Value = Sede_Passaggio
                rrcd4.Fields("numerotransazione").Value = N_transizione
                rrcd4.Fields("idprogettorendiconto").Value = Me.C_ProgettoRendiconto
                rrcd4.Fields("idprogettoadmin").Value = rrcd0.Fields("idprogettoadmin").Value
                If F_UsaBadge(rrcd4.Fields("idconto").Value) Then
                    rrcd4.Fields("Badge").Value = F_Badge(C_Contatto)
                End If


                rrcd4.Fields("DValuta").Value = 0
                rrcd4.Fields("AValuta").Value = 0
                If rrcd4.Fields("IdValuta").Value = 1001 Then
                    rrcd4.Fields("importodepositi").Value = rrcd4.Fields("eurodepositi").Value
                    rrcd4.Fields("importoprelievi").Value = rrcd4.Fields("europrelievi").Value
                End If

                rrcd4.Fields("DValuta").Value = rrcd4.Fields("importodepositi").Value * 0
                rrcd4.Fields("AValuta").Value = rrcd4.Fields("importoprelievi").Value * 0

                Cn_rcd1Update(rrcd4)

L00:
                If IsNothing.IsNt(Percentuale) Then
                    Percentuale = 100
                End If

                ' ImpInp is worked out here only to decide whether to skip the INPS row. After
                ' AddNew it is computed again through FormatNumber, which rounds to two decimals
                ' in a String that is then converted back to a Double, and the remainder rule is
                ' applied a second time.
                ImpInp = InpsDat * Percentuale / 100

                ImpInp = Math.Round(ImpInp, 2)

                If RipartitoEmolumento = 100 Then

                    ImpInp = InpsDat - RipInpsDip

                End If

                If IsNothing.IsNt(ImpInp) = True Then
                    GoTo L1
                End If

                If IsNothing.IsNt(InpsDat * Percentuale) = True Then
                    GoTo L1
                End If


                rrcd4.AddNew()
                rrcd4.Fields("idsedecompetenza").Value = C_SedeCompetenza
                rrcd4.Fields("idsedeamm").Value = C_SedeAmm
                rrcd4.Fields("dataTransazione").Value = Databusta.Text

                descrizione = "INPS  " & collaboratore & "  " & DataReport.Text
                If Len(descrizione) < 61 Then
                    rrcd4.Fields("Description").Value = descrizione
                Else
                    rrcd4.Fields("Description").Value = Mid(descrizione, 1, 60)
                End If


                rrcd4.Fields("Ref_Nr").Value = ""
                If IsDBNull(NrPr.Text) = False Then
                    rrcd4.Fields("NrPr").Value = NrPr.Text
                End If

                rrcd4.Fields("Quantita").Value = 1

                If C_ProgettoRendiconto = 10000001 Then
                    rrcd4.Fields("idconto").Value = FF_InpsE(C_Contatto)
                    rrcd4.Fields("IdGruppo").Value = Conto_Collegato(rrcd4.Fields("idconto").Value)
                Else
                    rrcd4.Fields("idconto").Value = rrcd0.Fields("idconto").Value
                    rrcd4.Fields("IdGruppo").Value = FF_GInpsE(C_Contatto)
                End If


                rrcd4.Fields("idprogetto").Value = Progetto_Collegato(rrcd4.Fields("idconto").Value)
                rrcd4.Fields("idContatto").Value = 0
                If F_Anagrafica(rrcd4.Fields("idconto").Value) Then
                    rrcd4.Fields("idContatto").Value = C_Contatto
                End If
                rrcd4.Fields("DataReport").Value = Me.DataReport.Text


                rrcd4.Fields("importodepositi").Value = 0
                rrcd4.Fields("importoprelievi").Value = 0
                rrcd4.Fields("eurodepositi").Value = 0
                rrcd4.Fields("europrelievi").Value = 0

                ImpInp = FormatNumber(InpsDat * Percentuale / 100, 2)

                If RipartitoEmolumento = 100 Then

                    ImpInp = InpsDat - RipInpsDip

                End If


                If Combo1.Text = "Debito" Then
                    rrcd4.Fields("eurodepositi").Value = ImpInp
                Else
                    rrcd4.Fields("europrelievi").Value = ImpInp
                End If
                If rrcd4.Fields("europrelievi").Value < 0 Then
                    rrcd4.Fields("eurodepositi").Value = rrcd4.Fields("europrelievi").Value * (-1)
                    rrcd4.Fields("europrelievi").Value = 0
                End If
                If rrcd4.Fields("eurodepositi").Value < 0 Then
                    rrcd4.Fields("europrelievi").Value = rrcd4.Fields("eurodepositi").Value * (-1)
                    rrcd4.Fields("eurodepositi").Value = 0
                End If

                ' RipInpsDip adds up the INPS shares posted so far; the remainder rule subtracts
                ' it from InpsDat.
                RipInpsDip = RipInpsDip + ImpInp

                rrcd4.Fields("IdValuta").Value = C_Valuta

                rrcd4.Fields("idsede").Value = Sede_Passaggio
                rrcd4.Fields("numerotransazione").Value = N_transizione
                rrcd4.Fields("idprogettorendiconto").Value = Me.C_ProgettoRendiconto
                rrcd4.Fields("idprogettoadmin").Value = rrcd0.Fields("idprogettoadmin").Value
                If F_UsaBadge(rrcd4.Fields("idconto").Value) Then
                    rrcd4.Fields("Badge").Value = F_Badge(C_Contatto)
                End If


                rrcd4.Fields("DValuta").Value = 0
                rrcd4.Fields("AValuta").Value = 0
                If rrcd4.Fields("IdValuta").Value = 1001 Then
                    rrcd4.Fields("importodepositi").Value = rrcd4.Fields("eurodepositi").Value
                    rrcd4.Fields("importoprelievi").Value = rrcd4.Fields("europrelievi").Value
                End If

                rrcd4.Fields("DValuta").Value = rrcd4.Fields("importodepositi").Value * 0
                rrcd4.Fields("AValuta").Value = rrcd4.Fields("importoprelievi").Value * 0

                Cn_rcd1Update(rrcd4)

L1:
                If IsNothing.IsNt(Percentuale) Then
                    Percentuale = 100
                End If

                ' The other-fund share row is skipped when IsNothing.IsNt returns True for
                ' AltriFondiDat times Percentuale, so control goes to L2 and the next detail line.
                If IsNothing.IsNt(AltriFondiDat * Percentuale) = True Then
                    GoTo L2
                End If

                rrcd4.AddNew()
                rrcd4.Fields("idsedecompetenza").Value = C_SedeCompetenza
                rrcd4.Fields("idsedeamm").Value = C_SedeAmm
                rrcd4.Fields("dataTransazione").Value = Databusta.Text

                descrizione = "AltriFondi  " & collaboratore & "  " & DataReport.Text
                If Len(descrizione) < 61 Then
                    rrcd4.Fields("Description").Value = descrizione
                Else
                    rrcd4.Fields("Description").Value = Mid(descrizione, 1, 60)
                End If
                rrcd4.Fields("Ref_Nr").Value = ""
                If IsDBNull(NrPr.Text) = False Then
                    rrcd4.Fields("NrPr").Value = NrPr.Text
                End If




                If C_ProgettoRendiconto = 10000001 Then
                    rrcd4.Fields("idconto").Value = FF_IdAltriFondiE(C_Contatto)
                    rrcd4.Fields("IdGruppo").Value = Conto_Collegato(rrcd4.Fields("idconto").Value)
                Else
                    rrcd4.Fields("idconto").Value = rrcd0.Fields("idconto").Value
                    rrcd4.Fields("IdGruppo").Value = Conto_Collegato(FF_IdAltriFondiE(C_Contatto))
                End If
                rrcd4.Fields("idprogetto").Value = Progetto_Collegato(rrcd4.Fields("idconto").Value)
                rrcd4.Fields("idContatto").Value = 0
                If F_Anagrafica(rrcd4.Fields("idconto").Value) Then
                    rrcd4.Fields("idContatto").Value = C_Contatto
                End If
                rrcd4.Fields("DataReport").Value = Me.DataReport.Text


                rrcd4.Fields("importodepositi").Value = 0
                rrcd4.Fields("importoprelievi").Value = 0
                rrcd4.Fields("eurodepositi").Value = 0
                rrcd4.Fields("europrelievi").Value = 0

                ' InpsDatAppoggio is reused here to hold the other-fund share, and
                ' AltriFondiDatAppoggio keeps the running total of those shares. On the line that
                ' completes 100 percent, the share becomes AltriFondiDat minus that total.
                InpsDatAppoggio = Math.Round((AltriFondiDat * Percentuale) / 100, 2)
                If RipartitoEmolumento = 100 Then

                    InpsDatAppoggio = AltriFondiDat - AltriFondiDatAppoggio

                End If


                If Combo1.Text = "Debito" Then
                    rrcd4.Fields("eurodepositi").Value = InpsDatAppoggio
                Else
                    rrcd4.Fields("europrelievi").Value = InpsDatAppoggio
                End If
                If rrcd4.Fields("europrelievi").Value < 0 Then
                    rrcd4.Fields("eurodepositi").Value = rrcd4.Fields("europrelievi").Value * (-1)
                    rrcd4.Fields("europrelievi").Value = 0
                End If
                If rrcd4.Fields("eurodepositi").Value < 0 Then
                    rrcd4.Fields("europrelievi").Value = rrcd4.Fields("eurodepositi").Value * (-1)
                    rrcd4.Fields("eurodepositi").Value = 0
                End If

                'Totale AltriFondi Datore di lavoro

                AltriFondiDatAppoggio = AltriFondiDatAppoggio + InpsDatAppoggio

                rrcd4.Fields("IdValuta").Value = C_Valuta

                rrcd4.Fields("idsede").Value = Sede_Passaggio
                rrcd4.Fields("numerotransazione").Value = N_transizione
                rrcd4.Fields("idprogettorendiconto").Value = Me.C_ProgettoRendiconto
                rrcd4.Fields("idprogettoadmin").Value = rrcd0.Fields("idprogettoadmin").Value
                If F_UsaBadge(rrcd4.Fields("idconto").Value) Then
                    rrcd4.Fields("Badge").Value = F_Badge(C_Contatto)
                End If


                rrcd4.Fields("DValuta").Value = 0
                rrcd4.Fields("AValuta").Value = 0
                If rrcd4.Fields("IdValuta").Value = 1001 Then
                    rrcd4.Fields("importodepositi").Value = rrcd4.Fields("eurodepositi").Value
                    rrcd4.Fields("importoprelievi").Value = rrcd4.Fields("europrelievi").Value
                End If

                rrcd4.Fields("DValuta").Value = rrcd4.Fields("importodepositi").Value * 0
                rrcd4.Fields("AValuta").Value = rrcd4.Fields("importoprelievi").Value * 0
                Cn_rcd1Update(rrcd4)

' Every path through a detail line reaches L2, including a line skipped at the start, so each pass
' ends with MoveNext and the loop stops at EOF.
L2:
                rrcd0.MoveNext()
            End While

        End If

        ' ContabilizzaIrpef runs while rrcd0 and rrcd4 are still open, before they are closed
        ' below.
        ContabilizzaIrpef()

        ' Arrot is a Decimal copy of ArrAtt that is passed to Registra_arrotondamento. Whatever
        ' Arrot holds afterwards is copied back into ArrAtt. Nothing is passed when IsNothing.IsNt
        ' returns True for ArrAtt.
        If IsNothing.IsNt(ArrAtt) = False Then
            Arrot = ArrAtt
            Registra_arrotondamento(Arrot)
            ArrAtt = Arrot
        End If

        rrcd0.Close()

        rrcd4.Close()
        ' P_AggiornaLoco and P_AggiornaNrPr receive the transaction number and the sede only after
        ' every ledger row of this run has been handed to Cn_rcd1Update and both recordsets have
        ' been closed.
        CreaViewes_14.P_AggiornaLoco(N_transizione, Sede_Passaggio)
        P_AggiornaNrPr(N_transizione, Sede_Passaggio)

        ' On Error GoTo Def covers only the Open of BusteTesta. If that Open fails, Def resumes at
        ' L3, so the header update is skipped but the clean-up still runs. Resume Next comes back
        ' on straight after.
        On Error GoTo Def

        sql = "Select * from BusteTesta where idbusta =" & Id_Busta
        rrcd4.Open(sql, cn, CursorTypeEnum.adOpenKeyset, LockTypeEnum.adLockPessimistic)

        On Error Resume Next
        ' An empty result means Id_Busta has no header yet, so a new one is added; otherwise the
        ' existing header is overwritten.
        If rrcd4.EOF Then
            rrcd4.AddNew()
        End If

        ' The header stores each contribution pair as two separate values, not summed.
        ' ConguaglioIrpef, DetrazioneIrpef, IrpefLorda, AddRegionale and AddComunale are set to 0.
        ' Debito_Credito and Debito_CreditoConguaglio both take Combo1's text.
        rrcd4.Fields("Acconti").Value = Me.Acconti.Text
        rrcd4.Fields("AltreTrattenute").Value = Me.AltreTrattenute.Text
        rrcd4.Fields("ConguaglioIrpef").Value = 0
        rrcd4.Fields("databusta").Value = Me.Databusta.Text
        rrcd4.Fields("idsedeamm").Value = Me.C_SedeAmm
        ' DataReport is written only when the text can be read as a date, so a blank field leaves
        ' the stored value unchanged.
        If IsDate(Me.DataReport.Text) = True Then
            rrcd4.Fields("DataReport").Value = Me.DataReport.Text
        End If
        rrcd4.Fields("Debito_Credito").Value = Me.Combo1.Text
        rrcd4.Fields("Debito_CreditoConguaglio").Value = Me.Combo1.Text

        rrcd4.Fields("DetrazioneIrpef").Value = 0
        rrcd4.Fields("idContatto").Value = Me.C_Contatto
        rrcd4.Fields("Donazione").Value = TExtra
        rrcd4.Fields("idprogetto").Value = C_ProgettoRendiconto
        rrcd4.Fields("idsede").Value = C_SedeCompetenza
        rrcd4.Fields("idsedelocale").Value = Sede_Passaggio
        rrcd4.Fields("IdValuta").Value = Me.C_Valuta
        rrcd4.Fields("InailDatore").Value = InailDat
        rrcd4.Fields("InailDipendente").Value = Inail


        ' OneriOng0 and Oneri0 are filled directly from the text boxes, not from the AltriFondiDat
        ' and AltriFondiDip Doubles read at the start.
        rrcd4.Fields("OneriOng0").Value = Me.AltriFondiDatore.Text
        rrcd4.Fields("Oneri0").Value = Me.AltriFondiDipendente.Text

        rrcd4.Fields("InpsDatore").Value = InpsDat
        rrcd4.Fields("InpsDipendente").Value = InpsDip
        rrcd4.Fields("IrpefLorda").Value = 0
        rrcd4.Fields("NettoInBusta").Value = Me.NettoInBusta.Text
        rrcd4.Fields("IrpefNetta").Value = Me.IrpefNetta.Text
        rrcd4.Fields("AddRegionale").Value = 0
        rrcd4.Fields("AddComunale").Value = 0
        rrcd4.Fields("ImponibileInps").Value = Me.ImponibileInps.Text
        rrcd4.Fields("ImponibileInail").Value = Me.ImponibileInail.Text
        rrcd4.Fields("AlInps").Value = Me.AlInps.Text
        rrcd4.Fields("AlInail").Value = Me.AlInail.Text
        rrcd4.Fields("ArrPrecedente").Value = Me.ArrPrecedente.Text
        rrcd4.Fields("ArrAttuale").Value = Me.ArrAttuale.Text
        ' AccontiPagamenti is set to 0 only when IsNothing.IsNt returns True for it, so a value
        ' already stored on the header is kept.
        If IsNothing.IsNt(rrcd4.Fields("AccontiPagamenti").Value) = True Then
            rrcd4.Fields("AccontiPagamenti").Value = 0
        End If

        rrcd4.Fields("numerotransazione").Value = N_transizione
        Cn_rcd1Update(rrcd4)


        Dim MiaBusta As Integer


        ' MiaBusta is read after the row has been given to Cn_rcd1Update, and Update is then
        ' called on the recordset once more before it is closed.
        MiaBusta = rrcd4.Fields("IdBusta").Value

        rrcd4.Update()

        rrcd4.Close()


        ' This update has no idbusta condition, so it sets AccontiPagamenti to 0 on every
        ' BusteTesta row where it is null, not only on this payslip.
        sql = "update bustetesta set AccontiPagamenti=0 where AccontiPagamenti is null "

        EseguiSqlComm(sql)

        ' When IsNothing.IsNt returns True for MiaBusta, the id is looked up instead by the
        ' NumeroTransazione text box, read through Val, and by Sede_Passaggio. The rrcd24
        ' recordset is opened and closed only for this lookup.
        If IsNothing.IsNt(MiaBusta) = True Then


            sql = "SELECT * "
            sql = sql & vbCrLf & " FROM BusteTesta where "
            sql = sql & vbCrLf & " NumeroTransazione = " & Val(NumeroTransazione.Text)
            sql = sql & vbCrLf & " and idsedelocale = " & Sede_Passaggio
            rrcd24.Open(sql, cn, CursorTypeEnum.adOpenKeyset, LockTypeEnum.adLockPessimistic)

            rrcd24.MoveFirst()
            MiaBusta = rrcd24.Fields("IdBusta").Value

            rrcd24.Close()


        End If

' L3 is reached both on the normal path and from Def, so the clean-up below runs whether or not
' the header was saved.
L3:
        On Error Resume Next

        ' Close_rrcd is called before and after MemorizzaIrpef. The two deletes go through cnn
        ' rather than cn and have no condition, so they empty BusteTestaTmp and BusteDettaglioTmp
        ' completely.
        Close_rrcd()

        MemorizzaIrpef()

        cnn.Execute("delete from BusteTestaTmp")
        cnn.Execute("delete from BusteDettaglioTmp")

        On Error Resume Next

        Close_rrcd()


        ' Exit Sub keeps the normal path from falling into the Def handler below it.
        Exit Sub
Def:
        Resume L3

    End Sub


End Class
