' Writes paired entries into the partitadoppia table from the values on this form, then records
' which transaction numbers belong together in partitadoppiaCollegate. Aggiorna_LggIncassoDonor
' first checks the reporting project and the date, then gets a number through
' AggiornaProgressivoPrimaNota. Through the shared rrcd4 recordset it writes a prelievi-side row
' on the F_AvereIntroitiDonor account, an optional balancing pair when Id_ContoIntroiti differs
' from that account, and a depositi-side row on C_contobanca. When C_Valuta_2 is not 1001, it
' passes that number to P_AggiornaLoco, gets a second number and writes a C_ContoTransfers /
' F_ContoInvii pair. Every row takes Iddate, Description, grossbirr and NetTransferred from the
' form, applies the same sign and currency rules, and reuses one reporting rate.
Partial Class TransferhqIncassoDonor
    Inherits System.Windows.Forms.Form

    ''' <summary>
    ''' No error handler is active until the first On Error GoTo ERR_HANDLER further down. Failures
    ''' in the date check, in opening rrcd4 or in getting the number therefore reach the caller as
    ''' ordinary exceptions. After that point, a failure shows Err.Description and ends at Annulla.
    ''' </summary>
    Private Sub Aggiorna_LggIncassoDonor()
        ' IsNothing.IsNt decides whether a value counts as empty. With no reporting project, focus
        ' moves to DcProgetto and nothing is opened or written.
        If IsNothing.IsNt(C_ProgettoRendiconto) Then
            DcProgetto.Focus()
            Exit Sub
        End If
        Dim NumeroProgressivo As Double
        Dim ValutaRendiconto As Double
        Dim IsoValuta As String
        Dim TassoCambioRendiconto As Double

        ' The earlier exit already rules out an empty project, so in practice only the size test
        ' decides here; VB's And evaluates both sides anyway. For example, 10000002 gets
        ' C_SedeCompetenza from Funzioni.Sede_progetto, while 10000001 or lower keeps whatever
        ' C_SedeCompetenza already held.
        If Not IsNothing.IsNt(C_ProgettoRendiconto) And C_ProgettoRendiconto > 10000001 Then
            C_SedeCompetenza = Funzioni.Sede_progetto(C_ProgettoRendiconto)
        End If

        ' The same text is passed as both date bounds, so ControllaDate checks the single Iddate
        ' value against the project and Identificasede.Id_SedeGlobale. On False the user sees
        ' S_WrongDate, focus goes to Iddate, and no recordset has been opened yet.
        If ControllaDate(Iddate.Text, Iddate.Text, C_ProgettoRendiconto, Identificasede.Id_SedeGlobale) = False Then
            MsgBox(S_WrongDate, MsgBoxStyle.Critical)
            Iddate.Focus()
            Exit Sub
        End If

        Id_Progetto = C_ProgettoRendiconto


        ' rrcd4 is opened on an idtransazione = 0 filter only to act as a target for AddNew and
        ' Update. The keyset cursor with pessimistic locking allows inserts, and any rows the
        ' query matches are never read.
        TblOutput = "select * from partitadoppia where idtransazione =0"
        rrcd4.Open(TblOutput, cn, ADODB.CursorTypeEnum.adOpenKeyset, ADODB.LockTypeEnum.adLockPessimistic)
B:
        ' The B label makes a retry loop: AggiornaProgressivoPrimaNota is called again until
        ' IsNothing.IsNt no longer reports NumeroProgressivo as empty. Every row of the first
        ' transaction then carries that number.
        AggiornaProgressivoPrimaNota(NumeroProgressivo)
        If IsNothing.IsNt(NumeroProgressivo) Then GoTo B
        ' NumerotransazioneIncasso keeps this first number. The link row at the end reads it back
        ' from this text box, even after NumeroProgressivo has been replaced by a second number.
        NumerotransazioneIncasso.Text = NumeroProgressivo

        rrcd4.AddNew()

        ' Every row written by this method gets idprogetto 10000001, while the project chosen on
        ' the form goes into idprogettorendiconto.
        rrcd4.Fields("idprogetto").Value = 10000001
        rrcd4.Fields("dataTransazione").Value = Iddate.Text
        rrcd4.Fields("dataFattura").Value = Iddate.Text
        rrcd4.Fields("DataReport").Value = Iddate.Text
        rrcd4.Fields("Description").Value = Description.Text
        rrcd4.Fields("Ref_Nr").Value = ""
        ' The first row books the F_AvereIntroitiDonor account on the prelievi side, and its
        ' IdGruppo is looked up from that account through Conto_Collegato.
        rrcd4.Fields("idconto").Value = F_AvereIntroitiDonor()
        rrcd4.Fields("IdGruppo").Value = Conto_Collegato(rrcd4.Fields("idconto").Value)
        ' Id_ConBase is reread from each new row before the contact and badge tests, so those
        ' tests always see the account of the row being built.
        Dim Id_ConBase, Id_Conto_Collegato As Double
        Id_ConBase = rrcd4.Fields("idconto").Value

        ' The badge test runs after the contact test, so an account using badges wins: F_UsaBadge
        ' resets idContatto to 0 and stores N_Badge even when a contact was just written. With no
        ' C_Contatto, or an account that uses neither rule, idContatto is not set on this row.
        If Not IsNothing.IsNt(C_Contatto) Then
            If F_UsaContatto(Id_ConBase) = True Then
                rrcd4.Fields("idContatto").Value = C_Contatto
            End If
        End If

        If F_UsaBadge(Id_ConBase) = True Then
            rrcd4.Fields("idContatto").Value = 0
            rrcd4.Fields("Badge").Value = N_Badge
        End If


        ' All four amount fields are zeroed first, so any side this row does not fill is stored as
        ' 0. The grossbirr amount then goes to importoprelievi and the NetTransferred amount to
        ' europrelievi.
        rrcd4.Fields("importodepositi").Value = 0
        rrcd4.Fields("importoprelievi").Value = 0
        rrcd4.Fields("eurodepositi").Value = 0
        rrcd4.Fields("europrelievi").Value = 0

        rrcd4.Fields("importoprelievi").Value = grossbirr.Text
        rrcd4.Fields("eurodepositi").Value = 0
        rrcd4.Fields("europrelievi").Value = NetTransferred.Text


        rrcd4.Fields("IdValuta").Value = C_Valuta_2
        ' Every row written here starts with Spunta 0, Definito True and Correzione 0.
        rrcd4.Fields("Spunta").Value = 0
        rrcd4.Fields("Definito").Value = True
        rrcd4.Fields("Correzione").Value = 0
        rrcd4.Fields("idsede").Value = Identificasede.Id_SedeGlobale
        rrcd4.Fields("numerotransazione").Value = NumeroProgressivo
        rrcd4.Fields("idprogettorendiconto").Value = C_ProgettoRendiconto

        Id_Progetto = C_ProgettoRendiconto
        rrcd4.Fields("IdSedeCompetenza").Value = C_SedeCompetenza
' A run-time error on the next three field writes is ignored and execution continues with the next
' statement, so a write that fails leaves that field unwritten without any message. After them,
' errors go to ERR_HANDLER.
On Error Resume Next
        rrcd4.Fields("IdSedeAmm").Value = C_SedeAmm
On Error Resume Next
        rrcd4.Fields("DValuta").Value = 0
        rrcd4.Fields("AValuta").Value = 0
On Error GoTo ERR_HANDLER

        ' Each negative amount is moved to the opposite side as a positive value. Example:
        ' grossbirr -500 and NetTransferred -480 give importodepositi 500, importoprelievi 0,
        ' eurodepositi 480 and europrelievi 0. A value moved by the first test of a pair is
        ' positive, so the second test of that pair acts only on a value that was already
        ' negative.
        If rrcd4.Fields("europrelievi").Value < 0 Then
            rrcd4.Fields("eurodepositi").Value = rrcd4.Fields("europrelievi").Value * -1
            rrcd4.Fields("europrelievi").Value = 0
        End If
        If rrcd4.Fields("eurodepositi").Value < 0 Then
            rrcd4.Fields("europrelievi").Value = rrcd4.Fields("eurodepositi").Value * -1
            rrcd4.Fields("eurodepositi").Value = 0

        End If
        If rrcd4.Fields("importoprelievi").Value < 0 Then
            rrcd4.Fields("importodepositi").Value = rrcd4.Fields("importoprelievi").Value * -1
            rrcd4.Fields("importoprelievi").Value = 0
        End If
        If rrcd4.Fields("importodepositi").Value < 0 Then
            rrcd4.Fields("importoprelievi").Value = rrcd4.Fields("importodepositi").Value * -1
            rrcd4.Fields("importodepositi").Value = 0
        End If

        ' For currency 1001, the importo fields are overwritten with the euro fields, so the
        ' NetTransferred amount drives the reporting columns. Example: grossbirr 1000 and
        ' NetTransferred 980 with IdValuta 1001 leave importoprelievi at 980.
        If rrcd4.Fields("IdValuta").Value = 1001 Then
            rrcd4.Fields("importodepositi").Value = rrcd4.Fields("eurodepositi").Value
            rrcd4.Fields("importoprelievi").Value = rrcd4.Fields("europrelievi").Value
        End If

        If rrcd4.Fields("IdValuta").Value = 1001 Then
            rrcd4.Fields("importodepositi").Value = rrcd4.Fields("eurodepositi").Value
            rrcd4.Fields("importoprelievi").Value = rrcd4.Fields("europrelievi").Value
        End If
        ' Each side is converted with the rate F_TassoRendiconto returns for the row's currency
        ' string, its DataReport and the reporting project. With importoprelievi 1000 and a rate
        ' of 0.5, AvereRendiconto is 500 and Darerendiconto stays 0.
        rrcd4.Fields("Darerendiconto").Value = rrcd4.Fields("importodepositi").Value * F_TassoRendiconto(StringaValuta(rrcd4.Fields("IdValuta").Value), rrcd4.Fields("DataReport").Value, rrcd4.Fields("idprogettorendiconto").Value)
        rrcd4.Fields("AvereRendiconto").Value = rrcd4.Fields("importoprelievi").Value * F_TassoRendiconto(StringaValuta(rrcd4.Fields("IdValuta").Value), rrcd4.Fields("DataReport").Value, rrcd4.Fields("idprogettorendiconto").Value)
        ' This rate is taken once, from DataCombo3.Text and Iddate, not from the row's own
        ' currency. The rate and the ISO code of the project's report currency are reused
        ' unchanged for every later row in both transactions.
        TassoCambioRendiconto = F_TassoRendiconto(DataCombo3.Text, Iddate.Text, C_ProgettoRendiconto)
        ValutaRendiconto = F_ValutaReport(rrcd4.Fields("idprogettorendiconto").Value)
        IsoValuta = F_ValutaIso(ValutaRendiconto)
        rrcd4.Fields("IsoValuta").Value = IsoValuta
        ' TassoCambio stores the reciprocal of that rate, so a rate of 0.5 is stored as 2.
        rrcd4.Fields("TassoCambio").Value = 1 / TassoCambioRendiconto
        ' Update saves the row, and each later AddNew on the same open rrcd4 starts a fresh row.
        rrcd4.Update()

        ' Runs only when Id_ContoIntroiti is not empty and differs from F_AvereIntroitiDonor; VB
        ' evaluates = before Not. The two rows added here balance each other under the same
        ' transaction number. One is a prelievi-side row on Id_ContoIntroiti; the other is a
        ' depositi-side row with the same amounts on F_DareIntroitiDonor.
        If Not F_AvereIntroitiDonor() = Id_ContoIntroiti() And Not IsNothing.IsNt(Id_ContoIntroiti()) Then

            rrcd4.AddNew()

            rrcd4.Fields("idprogetto").Value = 10000001
            rrcd4.Fields("dataTransazione").Value = Iddate.Text
            rrcd4.Fields("dataFattura").Value = Iddate.Text
            rrcd4.Fields("DataReport").Value = Iddate.Text
            rrcd4.Fields("Description").Value = Description.Text
            rrcd4.Fields("Ref_Nr").Value = ""
            rrcd4.Fields("idconto").Value = Id_ContoIntroiti()
            rrcd4.Fields("IdGruppo").Value = Conto_Collegato(rrcd4.Fields("idconto").Value)

            Id_ConBase = rrcd4.Fields("idconto").Value

            If Not IsNothing.IsNt(C_Contatto) Then
                If F_UsaContatto(Id_ConBase) = True Then
                    rrcd4.Fields("idContatto").Value = C_Contatto
                End If
            End If

            If F_UsaBadge(Id_ConBase) = True Then
                rrcd4.Fields("idContatto").Value = 0
                rrcd4.Fields("Badge").Value = N_Badge
            End If

            rrcd4.Fields("importodepositi").Value = 0
            rrcd4.Fields("importoprelievi").Value = 0
            rrcd4.Fields("eurodepositi").Value = 0
            rrcd4.Fields("europrelievi").Value = 0

            rrcd4.Fields("importoprelievi").Value = grossbirr.Text
            rrcd4.Fields("eurodepositi").Value = 0
            rrcd4.Fields("europrelievi").Value = NetTransferred.Text

            rrcd4.Fields("IdValuta").Value = C_Valuta_2
            rrcd4.Fields("Spunta").Value = 0
            rrcd4.Fields("Definito").Value = True
            rrcd4.Fields("Correzione").Value = 0
            rrcd4.Fields("idsede").Value = Identificasede.Id_SedeGlobale
            rrcd4.Fields("numerotransazione").Value = NumeroProgressivo
            rrcd4.Fields("idprogettorendiconto").Value = C_ProgettoRendiconto

            Id_Progetto = C_ProgettoRendiconto
            rrcd4.Fields("IdSedeCompetenza").Value = C_SedeCompetenza
On Error Resume Next
            rrcd4.Fields("IdSedeAmm").Value = C_SedeAmm
On Error Resume Next
            rrcd4.Fields("DValuta").Value = 0
            rrcd4.Fields("AValuta").Value = 0
On Error GoTo ERR_HANDLER

            If rrcd4.Fields("europrelievi").Value < 0 Then
                rrcd4.Fields("eurodepositi").Value = rrcd4.Fields("europrelievi").Value * -1
                rrcd4.Fields("europrelievi").Value = 0
            End If
            If rrcd4.Fields("eurodepositi").Value < 0 Then
                rrcd4.Fields("europrelievi").Value = rrcd4.Fields("eurodepositi").Value * -1
                rrcd4.Fields("eurodepositi").Value = 0
            End If
            If rrcd4.Fields("importoprelievi").Value < 0 Then
                rrcd4.Fields("importodepositi").Value = rrcd4.Fields("importoprelievi").Value * -1
                rrcd4.Fields("importoprelievi").Value = 0
            End If
            If rrcd4.Fields("importodepositi").Value < 0 Then
                rrcd4.Fields("importoprelievi").Value = rrcd4.Fields("importodepositi").Value * -1
                rrcd4.Fields("importodepositi").Value = 0
            End If

            If rrcd4.Fields("IdValuta").Value = 1001 Then
                rrcd4.Fields("importodepositi").Value = rrcd4.Fields("eurodepositi").Value
                rrcd4.Fields("importoprelievi").Value = rrcd4.Fields("europrelievi").Value
            End If

            rrcd4.Fields("Darerendiconto").Value = rrcd4.Fields("importodepositi").Value * F_TassoRendiconto(StringaValuta(rrcd4.Fields("IdValuta").Value), rrcd4.Fields("DataReport").Value, rrcd4.Fields("idprogettorendiconto").Value)
            rrcd4.Fields("AvereRendiconto").Value = rrcd4.Fields("importoprelievi").Value * F_TassoRendiconto(StringaValuta(rrcd4.Fields("IdValuta").Value), rrcd4.Fields("DataReport").Value, rrcd4.Fields("idprogettorendiconto").Value)

            ' IsoValuta and TassoCambioRendiconto keep the values worked out for the first row;
            ' they are not recalculated.
            rrcd4.Fields("IsoValuta").Value = IsoValuta
            rrcd4.Fields("TassoCambio").Value = 1 / TassoCambioRendiconto
            rrcd4.Update()

            rrcd4.AddNew()

            rrcd4.Fields("idprogetto").Value = 10000001
            rrcd4.Fields("dataTransazione").Value = Iddate.Text
            rrcd4.Fields("dataFattura").Value = Iddate.Text
            rrcd4.Fields("Description").Value = Description.Text
            rrcd4.Fields("DataReport").Value = Iddate.Text
            rrcd4.Fields("Ref_Nr").Value = ""
            rrcd4.Fields("idconto").Value = F_DareIntroitiDonor()
            rrcd4.Fields("IdGruppo").Value = Conto_Collegato(rrcd4.Fields("idconto").Value)

            ' This row starts with idContatto 0, so the field has a value even when neither the
            ' contact rule nor the badge rule applies.
            rrcd4.Fields("idContatto").Value = 0

            Id_ConBase = rrcd4.Fields("idconto").Value

            If Not IsNothing.IsNt(C_Contatto) Then
                If F_UsaContatto(Id_ConBase) = True Then
                    rrcd4.Fields("idContatto").Value = C_Contatto
                End If
            End If

            If F_UsaBadge(Id_ConBase) = True Then
                rrcd4.Fields("idContatto").Value = 0
                rrcd4.Fields("Badge").Value = N_Badge
            End If

            rrcd4.Fields("importodepositi").Value = 0
            rrcd4.Fields("importoprelievi").Value = 0
            rrcd4.Fields("eurodepositi").Value = 0
            rrcd4.Fields("europrelievi").Value = 0

            ' Amounts go to the depositi side here, mirroring the Id_ContoIntroiti row so the pair
            ' balances.
            rrcd4.Fields("importodepositi").Value = grossbirr.Text
            rrcd4.Fields("eurodepositi").Value = NetTransferred.Text
            rrcd4.Fields("europrelievi").Value = 0

            rrcd4.Fields("IdValuta").Value = C_Valuta_2
            rrcd4.Fields("Spunta").Value = 0
            rrcd4.Fields("Definito").Value = True
            rrcd4.Fields("Correzione").Value = 0
            rrcd4.Fields("idsede").Value = Identificasede.Id_SedeGlobale
            rrcd4.Fields("numerotransazione").Value = NumeroProgressivo
            rrcd4.Fields("idprogettorendiconto").Value = C_ProgettoRendiconto

            Id_Progetto = C_ProgettoRendiconto
            rrcd4.Fields("IdSedeCompetenza").Value = C_SedeCompetenza
' The repeated F_UsaBadge test and Badge write that follow also run under On Error Resume Next, up
' to the next On Error GoTo ERR_HANDLER, so an error in them is skipped.
On Error Resume Next
            rrcd4.Fields("IdSedeAmm").Value = C_SedeAmm

            Id_ConBase = rrcd4.Fields("idconto").Value
            If F_UsaBadge(Id_ConBase) = True Then
                rrcd4.Fields("Badge").Value = N_Badge
            End If

On Error Resume Next
            rrcd4.Fields("DValuta").Value = 0
            rrcd4.Fields("AValuta").Value = 0
On Error GoTo ERR_HANDLER

            If rrcd4.Fields("europrelievi").Value < 0 Then
                rrcd4.Fields("eurodepositi").Value = rrcd4.Fields("europrelievi").Value * -1
                rrcd4.Fields("europrelievi").Value = 0
            End If
            If rrcd4.Fields("eurodepositi").Value < 0 Then
                rrcd4.Fields("europrelievi").Value = rrcd4.Fields("eurodepositi").Value * -1
                rrcd4.Fields("eurodepositi").Value = 0
            End If
            If rrcd4.Fields("importoprelievi").Value < 0 Then
                rrcd4.Fields("importodepositi").Value = rrcd4.Fields("importoprelievi").Value * -1
                rrcd4.Fields("importoprelievi").Value = 0
            End If
            If rrcd4.Fields("importodepositi").Value < 0 Then
                rrcd4.Fields("importoprelievi").Value = rrcd4.Fields("importodepositi").Value * -1
                rrcd4.Fields("importodepositi").Value = 0
            End If

            If rrcd4.Fields("IdValuta").Value = 1001 Then
                rrcd4.Fields("importodepositi").Value = rrcd4.Fields("eurodepositi").Value
                rrcd4.Fields("importoprelievi").Value = rrcd4.Fields("europrelievi").Value
            End If

            rrcd4.Fields("Darerendiconto").Value = rrcd4.Fields("importodepositi").Value * F_TassoRendiconto(StringaValuta(rrcd4.Fields("IdValuta").Value), rrcd4.Fields("DataReport").Value, rrcd4.Fields("idprogettorendiconto").Value)
            rrcd4.Fields("AvereRendiconto").Value = rrcd4.Fields("importoprelievi").Value * F_TassoRendiconto(StringaValuta(rrcd4.Fields("IdValuta").Value), rrcd4.Fields("DataReport").Value, rrcd4.Fields("idprogettorendiconto").Value)

            rrcd4.Fields("IsoValuta").Value = IsoValuta
            rrcd4.Fields("TassoCambio").Value = 1 / TassoCambioRendiconto
            rrcd4.Update()

        End If

        ' Both branches write the C_contobanca row. With currency 1001 the first transaction is
        ' the only one; with any other currency a second transaction follows.
        If C_Valuta_2 = 1001 Then

            rrcd4.AddNew()

            rrcd4.Fields("idprogetto").Value = 10000001
            rrcd4.Fields("dataTransazione").Value = Iddate.Text
            rrcd4.Fields("dataFattura").Value = Iddate.Text
            rrcd4.Fields("Description").Value = Description.Text
            rrcd4.Fields("Ref_Nr").Value = ""
            ' The C_contobanca row takes the depositi side and balances the F_AvereIntroitiDonor
            ' row: grossbirr goes to importodepositi and NetTransferred to eurodepositi.
            rrcd4.Fields("idconto").Value = C_contobanca
            rrcd4.Fields("IdGruppo").Value = Conto_Collegato(rrcd4.Fields("idconto").Value)

            rrcd4.Fields("DataReport").Value = Iddate.Text

            Id_ConBase = rrcd4.Fields("idconto").Value

            If Not IsNothing.IsNt(C_Contatto) Then
                If F_UsaContatto(Id_ConBase) = True Then
                    rrcd4.Fields("idContatto").Value = C_Contatto
                End If
            End If

            If F_UsaBadge(Id_ConBase) = True Then
                rrcd4.Fields("idContatto").Value = 0
                rrcd4.Fields("Badge").Value = N_Badge
            End If

            rrcd4.Fields("IdValuta").Value = C_Valuta_2
            rrcd4.Fields("Spunta").Value = 0
            rrcd4.Fields("Definito").Value = True
            rrcd4.Fields("Correzione").Value = 0
            rrcd4.Fields("importodepositi").Value = 0
            rrcd4.Fields("importoprelievi").Value = 0
            rrcd4.Fields("eurodepositi").Value = 0
            rrcd4.Fields("europrelievi").Value = 0

            rrcd4.Fields("importodepositi").Value = grossbirr.Text
            rrcd4.Fields("importoprelievi").Value = 0
            rrcd4.Fields("eurodepositi").Value = NetTransferred.Text
            rrcd4.Fields("europrelievi").Value = 0


            rrcd4.Fields("idsede").Value = Identificasede.Id_SedeGlobale
            rrcd4.Fields("numerotransazione").Value = NumeroProgressivo
            rrcd4.Fields("idprogettorendiconto").Value = C_ProgettoRendiconto

            Id_Progetto = C_ProgettoRendiconto
            rrcd4.Fields("IdSedeCompetenza").Value = C_SedeCompetenza
On Error Resume Next
            rrcd4.Fields("IdSedeAmm").Value = C_SedeAmm

On Error Resume Next
            rrcd4.Fields("DValuta").Value = 0
            rrcd4.Fields("AValuta").Value = 0
On Error GoTo ERR_HANDLER

            If rrcd4.Fields("europrelievi").Value < 0 Then
                rrcd4.Fields("eurodepositi").Value = rrcd4.Fields("europrelievi").Value * -1
                rrcd4.Fields("europrelievi").Value = 0
            End If
            If rrcd4.Fields("eurodepositi").Value < 0 Then
                rrcd4.Fields("europrelievi").Value = rrcd4.Fields("eurodepositi").Value * -1
                rrcd4.Fields("eurodepositi").Value = 0
            End If
            If rrcd4.Fields("importoprelievi").Value < 0 Then
                rrcd4.Fields("importodepositi").Value = rrcd4.Fields("importoprelievi").Value * -1
                rrcd4.Fields("importoprelievi").Value = 0
            End If
            If rrcd4.Fields("importodepositi").Value < 0 Then
                rrcd4.Fields("importoprelievi").Value = rrcd4.Fields("importodepositi").Value * -1
                rrcd4.Fields("importodepositi").Value = 0
            End If

            If rrcd4.Fields("IdValuta").Value = 1001 Then
                rrcd4.Fields("importodepositi").Value = rrcd4.Fields("eurodepositi").Value
                rrcd4.Fields("importoprelievi").Value = rrcd4.Fields("europrelievi").Value
            End If

            rrcd4.Fields("Darerendiconto").Value = rrcd4.Fields("importodepositi").Value * F_TassoRendiconto(StringaValuta(rrcd4.Fields("IdValuta").Value), rrcd4.Fields("DataReport").Value, rrcd4.Fields("idprogettorendiconto").Value)
            rrcd4.Fields("AvereRendiconto").Value = rrcd4.Fields("importoprelievi").Value * F_TassoRendiconto(StringaValuta(rrcd4.Fields("IdValuta").Value), rrcd4.Fields("DataReport").Value, rrcd4.Fields("idprogettorendiconto").Value)

            rrcd4.Fields("IsoValuta").Value = IsoValuta
            rrcd4.Fields("TassoCambio").Value = 1 / TassoCambioRendiconto
            ' This path then falls through to Fine without a second number, so Numerotransazione
            ' and NumerotransazioneIncasso end up showing the same number.
            rrcd4.Update()


        Else

            rrcd4.AddNew()

            rrcd4.Fields("idprogetto").Value = 10000001
            rrcd4.Fields("dataTransazione").Value = Iddate.Text
            rrcd4.Fields("dataFattura").Value = Iddate.Text
            rrcd4.Fields("Description").Value = Description.Text
            rrcd4.Fields("Ref_Nr").Value = ""
            rrcd4.Fields("idconto").Value = C_contobanca
            rrcd4.Fields("IdGruppo").Value = Conto_Collegato(rrcd4.Fields("idconto").Value)


            ' Here idContatto defaults to 0 before the contact and badge rules, unlike the row
            ' written for currency 1001.
            rrcd4.Fields("idContatto").Value = 0

            Id_ConBase = rrcd4.Fields("idconto").Value

            If Not IsNothing.IsNt(C_Contatto) Then
                If F_UsaContatto(Id_ConBase) = True Then
                    rrcd4.Fields("idContatto").Value = C_Contatto
                End If
            End If

            If F_UsaBadge(Id_ConBase) = True Then
                rrcd4.Fields("idContatto").Value = 0
                rrcd4.Fields("Badge").Value = N_Badge
            End If

            rrcd4.Fields("DataReport").Value = Iddate.Text
            rrcd4.Fields("IdValuta").Value = C_Valuta_2
            rrcd4.Fields("Spunta").Value = 0
            rrcd4.Fields("Definito").Value = True
            rrcd4.Fields("Correzione").Value = 0
            rrcd4.Fields("importodepositi").Value = 0
            rrcd4.Fields("importoprelievi").Value = 0
            rrcd4.Fields("eurodepositi").Value = 0
            rrcd4.Fields("europrelievi").Value = 0

            rrcd4.Fields("importodepositi").Value = grossbirr.Text
            rrcd4.Fields("importoprelievi").Value = 0
            rrcd4.Fields("eurodepositi").Value = NetTransferred.Text

            rrcd4.Fields("europrelievi").Value = 0
            rrcd4.Fields("idsede").Value = Identificasede.Id_SedeGlobale
            rrcd4.Fields("numerotransazione").Value = NumeroProgressivo
            rrcd4.Fields("idprogettorendiconto").Value = C_ProgettoRendiconto

            Id_Progetto = C_ProgettoRendiconto
            rrcd4.Fields("IdSedeCompetenza").Value = C_SedeCompetenza
On Error Resume Next
            rrcd4.Fields("IdSedeAmm").Value = C_SedeAmm


            Id_ConBase = rrcd4.Fields("idconto").Value
            If F_UsaBadge(Id_ConBase) = True Then
                rrcd4.Fields("Badge").Value = N_Badge
            End If

On Error Resume Next
            rrcd4.Fields("DValuta").Value = 0
            rrcd4.Fields("AValuta").Value = 0
On Error GoTo ERR_HANDLER

            If rrcd4.Fields("europrelievi").Value < 0 Then
                rrcd4.Fields("eurodepositi").Value = rrcd4.Fields("europrelievi").Value * -1
                rrcd4.Fields("europrelievi").Value = 0
            End If
            If rrcd4.Fields("eurodepositi").Value < 0 Then
                rrcd4.Fields("europrelievi").Value = rrcd4.Fields("eurodepositi").Value * -1
                rrcd4.Fields("eurodepositi").Value = 0
            End If
            If rrcd4.Fields("importoprelievi").Value < 0 Then
                rrcd4.Fields("importodepositi").Value = rrcd4.Fields("importoprelievi").Value * -1
                rrcd4.Fields("importoprelievi").Value = 0
            End If
            If rrcd4.Fields("importodepositi").Value < 0 Then
                rrcd4.Fields("importoprelievi").Value = rrcd4.Fields("importodepositi").Value * -1
                rrcd4.Fields("importodepositi").Value = 0
            End If

            If rrcd4.Fields("IdValuta").Value = 1001 Then
                rrcd4.Fields("importodepositi").Value = rrcd4.Fields("eurodepositi").Value
                rrcd4.Fields("importoprelievi").Value = rrcd4.Fields("europrelievi").Value
            End If

            rrcd4.Fields("Darerendiconto").Value = rrcd4.Fields("importodepositi").Value * F_TassoRendiconto(StringaValuta(rrcd4.Fields("IdValuta").Value), rrcd4.Fields("DataReport").Value, rrcd4.Fields("idprogettorendiconto").Value)
            rrcd4.Fields("AvereRendiconto").Value = rrcd4.Fields("importoprelievi").Value * F_TassoRendiconto(StringaValuta(rrcd4.Fields("IdValuta").Value), rrcd4.Fields("DataReport").Value, rrcd4.Fields("idprogettorendiconto").Value)
            rrcd4.Fields("IsoValuta").Value = IsoValuta
            rrcd4.Fields("TassoCambio").Value = 1 / TassoCambioRendiconto
            rrcd4.Update()
            ' This message shows the first transaction number. Fine shows a second message with
            ' the next number, so on this path the user sees two messages.
            MsgBox(S_InfoRcdNr & NumeroProgressivo)


            ' rrcd4 is closed and P_AggiornaLoco is called with the first number before
            ' NumeroProgressivo is reused. The recordset is then reopened with the same query for
            ' the second transaction.
            rrcd4.Close()
            P_AggiornaLoco(NumeroProgressivo, Identificasede.Id_SedeGlobale)

            TblOutput = "select * from partitadoppia where idtransazione =0"
            rrcd4.Open(TblOutput, cn, ADODB.CursorTypeEnum.adOpenKeyset, ADODB.LockTypeEnum.adLockPessimistic)

            ' NumeroProgressivo is reset to 0 before the B2 loop asks AggiornaProgressivoPrimaNota
            ' for the second number. Like the first loop, it repeats until IsNothing.IsNt no
            ' longer reports the number as empty.
            NumeroProgressivo = 0
B2:
            AggiornaProgressivoPrimaNota(NumeroProgressivo)
            If IsNothing.IsNt(NumeroProgressivo) Then GoTo B2

            rrcd4.AddNew()

            rrcd4.Fields("idprogetto").Value = 10000001
            rrcd4.Fields("dataTransazione").Value = Iddate.Text
            rrcd4.Fields("dataFattura").Value = Iddate.Text
            rrcd4.Fields("Description").Value = Description.Text
            rrcd4.Fields("Ref_Nr").Value = ""
            ' The second transaction starts with C_ContoTransfers on the prelievi side, carrying
            ' the grossbirr and NetTransferred amounts. The F_ContoInvii row below takes the
            ' depositi side.
            rrcd4.Fields("idconto").Value = C_ContoTransfers
            rrcd4.Fields("IdGruppo").Value = Conto_Collegato(rrcd4.Fields("idconto").Value)

            rrcd4.Fields("idContatto").Value = 0

            Id_ConBase = rrcd4.Fields("idconto").Value

            If Not IsNothing.IsNt(C_Contatto) Then
                If F_UsaContatto(Id_ConBase) = True Then
                    rrcd4.Fields("idContatto").Value = C_Contatto
                End If
            End If

            If F_UsaBadge(Id_ConBase) = True Then
                rrcd4.Fields("idContatto").Value = 0
                rrcd4.Fields("Badge").Value = N_Badge
            End If

            rrcd4.Fields("DataReport").Value = Iddate.Text
            rrcd4.Fields("importodepositi").Value = 0
            rrcd4.Fields("importoprelievi").Value = 0
            rrcd4.Fields("eurodepositi").Value = 0
            rrcd4.Fields("europrelievi").Value = 0

            rrcd4.Fields("importoprelievi").Value = grossbirr.Text
            rrcd4.Fields("eurodepositi").Value = 0
            rrcd4.Fields("europrelievi").Value = NetTransferred.Text

            rrcd4.Fields("IdValuta").Value = C_Valuta_2
            rrcd4.Fields("Spunta").Value = 0
            rrcd4.Fields("Definito").Value = True
            rrcd4.Fields("Correzione").Value = 0
            rrcd4.Fields("idsede").Value = Identificasede.Id_SedeGlobale
            rrcd4.Fields("numerotransazione").Value = NumeroProgressivo
            rrcd4.Fields("idprogettorendiconto").Value = C_ProgettoRendiconto

            Id_Progetto = C_ProgettoRendiconto
            rrcd4.Fields("IdSedeCompetenza").Value = C_SedeCompetenza
On Error Resume Next
            rrcd4.Fields("IdSedeAmm").Value = C_SedeAmm

            Id_ConBase = rrcd4.Fields("idconto").Value
            If F_UsaBadge(Id_ConBase) = True Then
                rrcd4.Fields("Badge").Value = N_Badge
            End If

On Error Resume Next
            rrcd4.Fields("DValuta").Value = 0
            rrcd4.Fields("AValuta").Value = 0
On Error GoTo ERR_HANDLER

            If rrcd4.Fields("europrelievi").Value < 0 Then
                rrcd4.Fields("eurodepositi").Value = rrcd4.Fields("europrelievi").Value * -1
                rrcd4.Fields("europrelievi").Value = 0
            End If
            If rrcd4.Fields("eurodepositi").Value < 0 Then
                rrcd4.Fields("europrelievi").Value = rrcd4.Fields("eurodepositi").Value * -1
                rrcd4.Fields("eurodepositi").Value = 0
            End If
            If rrcd4.Fields("importoprelievi").Value < 0 Then
                rrcd4.Fields("importodepositi").Value = rrcd4.Fields("importoprelievi").Value * -1
                rrcd4.Fields("importoprelievi").Value = 0
            End If
            If rrcd4.Fields("importodepositi").Value < 0 Then
                rrcd4.Fields("importoprelievi").Value = rrcd4.Fields("importodepositi").Value * -1
                rrcd4.Fields("importodepositi").Value = 0
            End If

            If rrcd4.Fields("IdValuta").Value = 1001 Then
                rrcd4.Fields("importodepositi").Value = rrcd4.Fields("eurodepositi").Value
                rrcd4.Fields("importoprelievi").Value = rrcd4.Fields("europrelievi").Value
            End If

            rrcd4.Fields("Darerendiconto").Value = rrcd4.Fields("importodepositi").Value * F_TassoRendiconto(StringaValuta(rrcd4.Fields("IdValuta").Value), rrcd4.Fields("DataReport").Value, rrcd4.Fields("idprogettorendiconto").Value)
            rrcd4.Fields("AvereRendiconto").Value = rrcd4.Fields("importoprelievi").Value * F_TassoRendiconto(StringaValuta(rrcd4.Fields("IdValuta").Value), rrcd4.Fields("DataReport").Value, rrcd4.Fields("idprogettorendiconto").Value)
            rrcd4.Fields("IsoValuta").Value = IsoValuta
            rrcd4.Fields("TassoCambio").Value = 1 / TassoCambioRendiconto
            rrcd4.Update()

            rrcd4.AddNew()

            rrcd4.Fields("idprogetto").Value = 10000001
            rrcd4.Fields("dataTransazione").Value = Iddate.Text
            rrcd4.Fields("dataFattura").Value = Iddate.Text
            rrcd4.Fields("Description").Value = Description.Text
            rrcd4.Fields("Ref_Nr").Value = ""
            ' F_ContoInvii takes the depositi side of the second transaction and balances the
            ' C_ContoTransfers row.
            rrcd4.Fields("idconto").Value = F_ContoInvii()
            rrcd4.Fields("IdGruppo").Value = Conto_Collegato(rrcd4.Fields("idconto").Value)

            Id_ConBase = rrcd4.Fields("idconto").Value

            If Not IsNothing.IsNt(C_Contatto) Then
                If F_UsaContatto(Id_ConBase) = True Then
                    rrcd4.Fields("idContatto").Value = C_Contatto
                End If
            End If

            If F_UsaBadge(Id_ConBase) = True Then
                rrcd4.Fields("idContatto").Value = 0
                rrcd4.Fields("Badge").Value = N_Badge
            End If

            rrcd4.Fields("DataReport").Value = Iddate.Text
            rrcd4.Fields("IdValuta").Value = C_Valuta_2
            ' idContatto is forced back to 0 after the contact and badge rules, so this row never
            ' keeps C_Contatto, while a Badge written by F_UsaBadge stays.
            rrcd4.Fields("idContatto").Value = 0
            rrcd4.Fields("Spunta").Value = 0
            rrcd4.Fields("Definito").Value = True
            rrcd4.Fields("Correzione").Value = 0
            rrcd4.Fields("importodepositi").Value = 0
            rrcd4.Fields("importoprelievi").Value = 0
            rrcd4.Fields("eurodepositi").Value = 0
            rrcd4.Fields("europrelievi").Value = 0

            ' This branch is entered only when C_Valuta_2 was not 1001 at the branch test, and
            ' IdValuta carries that same value, so the grossbirr amount is taken here.
            If Not C_Valuta_2 = 1001 Then
                rrcd4.Fields("importodepositi").Value = grossbirr.Text
            Else
                rrcd4.Fields("importodepositi").Value = 0
            End If
            rrcd4.Fields("importoprelievi").Value = 0
            rrcd4.Fields("eurodepositi").Value = NetTransferred.Text
            rrcd4.Fields("europrelievi").Value = 0

            rrcd4.Fields("idsede").Value = Identificasede.Id_SedeGlobale
            rrcd4.Fields("numerotransazione").Value = NumeroProgressivo
            rrcd4.Fields("idprogettorendiconto").Value = C_ProgettoRendiconto

            Id_Progetto = C_ProgettoRendiconto
            rrcd4.Fields("IdSedeCompetenza").Value = C_SedeCompetenza
On Error Resume Next
            rrcd4.Fields("IdSedeAmm").Value = C_SedeAmm

On Error Resume Next
            rrcd4.Fields("DValuta").Value = 0
            rrcd4.Fields("AValuta").Value = 0
On Error GoTo ERR_HANDLER

            If rrcd4.Fields("europrelievi").Value < 0 Then
                rrcd4.Fields("eurodepositi").Value = rrcd4.Fields("europrelievi").Value * -1
                rrcd4.Fields("europrelievi").Value = 0
            End If
            If rrcd4.Fields("eurodepositi").Value < 0 Then
                rrcd4.Fields("europrelievi").Value = rrcd4.Fields("eurodepositi").Value * -1
                rrcd4.Fields("eurodepositi").Value = 0
            End If
            If rrcd4.Fields("importoprelievi").Value < 0 Then
                rrcd4.Fields("importodepositi").Value = rrcd4.Fields("importoprelievi").Value * -1
                rrcd4.Fields("importoprelievi").Value = 0
            End If
            If rrcd4.Fields("importodepositi").Value < 0 Then
                rrcd4.Fields("importoprelievi").Value = rrcd4.Fields("importodepositi").Value * -1
                rrcd4.Fields("importodepositi").Value = 0
            End If

            If rrcd4.Fields("IdValuta").Value = 1001 Then
                rrcd4.Fields("importodepositi").Value = rrcd4.Fields("eurodepositi").Value
                rrcd4.Fields("importoprelievi").Value = rrcd4.Fields("europrelievi").Value
            End If

            rrcd4.Fields("Darerendiconto").Value = rrcd4.Fields("importodepositi").Value * F_TassoRendiconto(StringaValuta(rrcd4.Fields("IdValuta").Value), rrcd4.Fields("DataReport").Value, rrcd4.Fields("idprogettorendiconto").Value)
            rrcd4.Fields("AvereRendiconto").Value = rrcd4.Fields("importoprelievi").Value * F_TassoRendiconto(StringaValuta(rrcd4.Fields("IdValuta").Value), rrcd4.Fields("DataReport").Value, rrcd4.Fields("idprogettorendiconto").Value)
            rrcd4.Fields("IsoValuta").Value = IsoValuta
            rrcd4.Fields("TassoCambio").Value = 1 / TassoCambioRendiconto
            rrcd4.Update()
        End If

Fine:
        ' NumeroProgressivo now holds the last number obtained: the only number when the currency
        ' is 1001, otherwise the second one. That number is shown in Numerotransazione, passed to
        ' P_AggiornaLoco and announced.
        Numerotransazione.Text = NumeroProgressivo
        rrcd4.Close()
        P_AggiornaLoco(NumeroProgressivo, Identificasede.Id_SedeGlobale)
        MsgBox(S_InfoRcdNr & NumeroProgressivo)

        ' rs refers to the same recordset object as rrcd3, so opening and closing rs acts on rrcd3
        ' itself; Close_rrcd runs afterwards.
        Dim rs As ADODB.Recordset = rrcd3

        ' The whole table is opened with a keyset cursor and pessimistic locking only so that one
        ' row can be added.
        sql = "select * from partitadoppiaCollegate"
        rs.Open(sql, cn, ADODB.CursorTypeEnum.adOpenKeyset, ADODB.LockTypeEnum.adLockPessimistic)

        rs.AddNew()

        ' The link row stores the form name, cut to 100 characters. All four number fields start
        ' at 0; only non-empty text boxes overwrite numerotransazione with the first number and
        ' NumeroTransazione1 with the last. NumeroTransazione2 and NumeroTransazione3 stay 0.
        rs.Fields("Form").Value = Strings.Left(Name, 100)
        rs.Fields("numerotransazione").Value = 0
        rs.Fields("NumeroTransazione1").Value = 0
        rs.Fields("NumeroTransazione2").Value = 0
        rs.Fields("NumeroTransazione3").Value = 0

        If Not IsNothing.IsNt(NumerotransazioneIncasso.Text) Then rs.Fields("numerotransazione").Value = NumerotransazioneIncasso.Text
        If Not IsNothing.IsNt(Numerotransazione.Text) Then rs.Fields("NumeroTransazione1").Value = Numerotransazione.Text

        rs.Fields("idsede").Value = Identificasede.Id_SedeGlobale

        rs.Update()
        rs.Close()
        rs = Nothing
        Close_rrcd()
        Exit Sub
' CancelUpdate discards only the row still being edited. Rows already saved by Update stay,
' because this method begins no transaction and rolls none back. Resume Next lets the cleanup
' continue even if rrcd4 has no pending row or is already closed.
Annulla:
On Error Resume Next
        rrcd4.CancelUpdate()
        rrcd4.Close()
        Close_rrcd()
        Exit Sub
' Shows the error text, then Resume Annulla clears the error state and runs the cleanup. The
' method then returns without writing the link row or showing the final number.
ERR_HANDLER:
        MsgBox(Err.Description)
        Resume Annulla


    End Sub
End Class
