' Saves a currency change as linked ledger rows in PartitaDoppia. Aggiorna_Lgg either gets a new
' transaction number or reuses the one in Numerotransazione_S after deleting that transaction's
' existing rows. It then adds a row on F_ContoInvii for NettoCambiato and a row on C_ContoDebito
' for AmountInEuro. When Bankcharges has a value, it adds a third row on C_ContoSpese. All rows
' share the number, the Iddate date, the site and the reporting project, and take their
' report-currency amounts from F_TassoRendiconto. On failure, the row still being added is
' cancelled and the error goes back to the caller.
Partial Friend Class TransfersAcquistoValutaCorr
  Inherits System.Windows.Forms.Form


  ''' <summary>
  ''' Reads the form's text boxes and the module values C_ProgettoRendiconto, C_SedeAmm,
  ''' C_ContoDebito, C_ContoSpese, Sede_Passaggio and N_Badge, so these must be set before the call.
  ''' The connection cn must also be open.
  ''' </summary>
  Private Sub Aggiorna_Lgg()

    Dim c As ADODB.Recordset = New ADODB.Recordset
    Dim Cambio, Idtr As Double
    Dim C_UscitaN As Double

    ' Only reporting projects numbered above 10000001 get their site looked up here. Otherwise
    ' C_SedeC keeps whatever value it already had, and every row copies it to IdSedeCompetenza.
    If Not IsNt(C_ProgettoRendiconto) And C_ProgettoRendiconto > 10000001 Then
      C_SedeC = Sede_progetto(C_ProgettoRendiconto)
    End If

    ' From here a failing statement stops the save; Command1_Click shows the error and undoes
    ' every row change of the save.
    On Error GoTo SalvataggioNow

    ' Val gives 0 for empty or non-numeric text, so a new entry starts from 0 until a number is
    ' assigned below.
    Idtr = Val(Numerotransazione_S.Text)


    ' New entry: AggiornaProgressivoPrimaNota is handed Idtr, and the resulting number is shown to
    ' the user and written to the text box.
    If IsNt(Numerotransazione_S.Text) Then
      AggiornaProgressivoPrimaNota(Idtr)
      MsgBox(S_InfoRcdNr & Idtr)


      Numerotransazione_S.Text = Idtr
    Else
      ' Existing entry: the rows with this number at Sede_Passaggio are deleted first, so saving
      ' again rewrites the transaction instead of adding a second copy. CDbl raises on non-numeric
      ' text, which jumps to the handler before anything is deleted.
      TblOutput = "delete FROM PartitaDoppia "
      TblOutput = TblOutput & " WHERE NumeroTransazione = "
      TblOutput = TblOutput & CDbl(Numerotransazione_S.Text)
      TblOutput = TblOutput & " and idsede = "
      TblOutput = TblOutput & Sede_Passaggio
      cn.Execute(TblOutput)
      Idtr = Numerotransazione_S.Text
    End If


    ' The rows this query returns are never read. It is opened only to get a keyset,
    ' pessimistically locked recordset that accepts AddNew.
    TblOutput = "select * from partitadoppia where idtransazione =0"
    If rrcd4.State = ADODB.ObjectStateEnum.adStateOpen Then rrcd4.Close()
    rrcd4.Open(TblOutput, cn, ADODB.CursorTypeEnum.adOpenKeyset, ADODB.LockTypeEnum.adLockPessimistic)


    ' First row: the F_ContoInvii account, fixed project 10000001, carrying the NettoCambiato
    ' amount.
    rrcd4.AddNew()
    rrcd4.Fields("idprogetto").Value = 10000001
    rrcd4.Fields("dataTransazione").Value = Iddate.Text
    rrcd4.Fields("dataFattura").Value = Iddate.Text

    rrcd4.Fields("Description").Value = "Change currency "
    rrcd4.Fields("Ref_Nr").Value = ""
    rrcd4.Fields("idconto").Value = F_ContoInvii
    rrcd4.Fields("IdGruppo").Value = Conto_Collegato(rrcd4.Fields("idconto").Value)

    rrcd4.Fields("DataReport").Value = Iddate.Text
    If F_UsaBadge(rrcd4.Fields("idconto").Value) Then rrcd4.Fields("Badge").Value = N_Badge

    rrcd4.Fields("importodepositi").Value = 0
    rrcd4.Fields("importoprelievi").Value = 0
    rrcd4.Fields("europrelievi").Value = 0
    rrcd4.Fields("eurodepositi").Value = 0

    ' Sign rule shared by all three rows: a positive amount stays a deposit, a negative one
    ' becomes a positive withdrawal. For example, NettoCambiato -250 gives europrelievi 250 and
    ' eurodepositi 0.
    rrcd4.Fields("eurodepositi").Value = NettoCambiato.Text

    If rrcd4.Fields("eurodepositi").Value < 0 Then
      rrcd4.Fields("europrelievi").Value = rrcd4.Fields("eurodepositi").Value * -1
      rrcd4.Fields("eurodepositi").Value = 0
    End If

    If rrcd4.Fields("europrelievi").Value < 0 Then
      rrcd4.Fields("eurodepositi").Value = rrcd4.Fields("europrelievi").Value * -1
      rrcd4.Fields("europrelievi").Value = 0
    End If

    ' Every row uses IdValuta 1001 and copies the euro columns into the importo columns, so the
    ' ledger amount equals the euro amount.
    rrcd4.Fields("IdValuta").Value = 1001


    rrcd4.Fields("importodepositi").Value = rrcd4.Fields("eurodepositi").Value
    rrcd4.Fields("importoprelievi").Value = rrcd4.Fields("europrelievi").Value

    rrcd4.Fields("Definito").Value = True
    rrcd4.Fields("Spunta").Value = 0
    rrcd4.Fields("Correzione").Value = 0



    rrcd4.Fields("idsede").Value = Sede_Passaggio
    rrcd4.Fields("numerotransazione").Value = Idtr
    rrcd4.Fields("idprogettorendiconto").Value = C_ProgettoRendiconto
    rrcd4.Fields("IdSedeCompetenza").Value = C_SedeC
    If IsNt(C_SedeAmm) Then C_SedeAmm = C_SedeC
    rrcd4.Fields("IdSedeAmm").Value = C_SedeAmm

    On Error GoTo SalvataggioNow
    rrcd4.Fields("DValuta").Value = 0
    rrcd4.Fields("AValuta").Value = 0
    rrcd4.Fields("DValuta").Value = rrcd4.Fields("importodepositi").Value * 0
    rrcd4.Fields("AValuta").Value = rrcd4.Fields("importoprelievi").Value * 0

    ' Report amounts are the ledger amount times the rate for that currency, DataReport and
    ' reporting project. TassoCambio stores the reciprocal; for example, a rate of 0.5 gives
    ' TassoCambio 2. IsoValuta is the report currency of the project.
    rrcd4.Fields("Darerendiconto").Value = rrcd4.Fields("importodepositi").Value * F_TassoRendiconto(StringaValuta(rrcd4.Fields("IdValuta").Value), rrcd4.Fields("DataReport").Value, rrcd4.Fields("idprogettorendiconto").Value)
    rrcd4.Fields("AvereRendiconto").Value = rrcd4.Fields("importoprelievi").Value * F_TassoRendiconto(StringaValuta(rrcd4.Fields("IdValuta").Value), rrcd4.Fields("DataReport").Value, rrcd4.Fields("idprogettorendiconto").Value)
    rrcd4.Fields("IsoValuta").Value = F_ValutaIso(F_ValutaReport(rrcd4.Fields("idprogettorendiconto").Value))
    rrcd4.Fields("TassoCambio").Value = 1 / F_TassoRendiconto(StringaValuta(rrcd4.Fields("IdValuta").Value), rrcd4.Fields("DataReport").Value, rrcd4.Fields("idprogettorendiconto").Value)

    rrcd4.Update()

    ' Second row: the C_ContoDebito account. AmountInEuro is entered on the withdrawal side, so
    ' 100 gives europrelievi 100, while -100 flips to eurodepositi 100.
    rrcd4.AddNew()
    rrcd4.Fields("idprogetto").Value = 10000001
    rrcd4.Fields("dataTransazione").Value = Iddate.Text
    rrcd4.Fields("dataFattura").Value = Iddate.Text


    rrcd4.Fields("Description").Value = "Change currency "
    rrcd4.Fields("Ref_Nr").Value = ""
    rrcd4.Fields("idconto").Value = C_ContoDebito

    rrcd4.Fields("IdGruppo").Value = Conto_Collegato(rrcd4.Fields("idconto").Value)

    rrcd4.Fields("DataReport").Value = Iddate.Text
    If F_UsaBadge(rrcd4.Fields("idconto").Value) Then rrcd4.Fields("Badge").Value = N_Badge
    rrcd4.Fields("Definito").Value = True
    rrcd4.Fields("Spunta").Value = 0
    rrcd4.Fields("Correzione").Value = 0
    rrcd4.Fields("importodepositi").Value = 0
    rrcd4.Fields("importoprelievi").Value = 0

    rrcd4.Fields("importodepositi").Value = 0

    rrcd4.Fields("eurodepositi").Value = 0
    rrcd4.Fields("europrelievi").Value = AmountInEuro.Text


    If rrcd4.Fields("eurodepositi").Value < 0 Then
      rrcd4.Fields("europrelievi").Value = rrcd4.Fields("eurodepositi").Value * -1
      rrcd4.Fields("eurodepositi").Value = 0
    End If

    If rrcd4.Fields("europrelievi").Value < 0 Then
      rrcd4.Fields("eurodepositi").Value = rrcd4.Fields("europrelievi").Value * -1
      rrcd4.Fields("europrelievi").Value = 0
    End If

    rrcd4.Fields("IdValuta").Value = 1001

    rrcd4.Fields("importodepositi").Value = rrcd4.Fields("eurodepositi").Value
    rrcd4.Fields("importoprelievi").Value = rrcd4.Fields("europrelievi").Value
    rrcd4.Fields("idsede").Value = Sede_Passaggio
    rrcd4.Fields("numerotransazione").Value = Idtr

    rrcd4.Fields("idprogettorendiconto").Value = C_ProgettoRendiconto
    rrcd4.Fields("IdSedeCompetenza").Value = C_SedeC
    If IsNt(C_SedeAmm) Then C_SedeAmm = C_SedeC
    rrcd4.Fields("IdSedeAmm").Value = C_SedeAmm


    On Error GoTo SalvataggioNow
    rrcd4.Fields("DValuta").Value = 0
    rrcd4.Fields("AValuta").Value = 0
    rrcd4.Fields("DValuta").Value = rrcd4.Fields("importodepositi").Value * 0
    rrcd4.Fields("AValuta").Value = rrcd4.Fields("importoprelievi").Value * 0

    rrcd4.Fields("Darerendiconto").Value = rrcd4.Fields("importodepositi").Value * F_TassoRendiconto(StringaValuta(rrcd4.Fields("IdValuta").Value), rrcd4.Fields("DataReport").Value, rrcd4.Fields("idprogettorendiconto").Value)
    rrcd4.Fields("AvereRendiconto").Value = rrcd4.Fields("importoprelievi").Value * F_TassoRendiconto(StringaValuta(rrcd4.Fields("IdValuta").Value), rrcd4.Fields("DataReport").Value, rrcd4.Fields("idprogettorendiconto").Value)
    rrcd4.Fields("IsoValuta").Value = F_ValutaIso(F_ValutaReport(rrcd4.Fields("idprogettorendiconto").Value))
    rrcd4.Fields("TassoCambio").Value = 1 / F_TassoRendiconto(StringaValuta(rrcd4.Fields("IdValuta").Value), rrcd4.Fields("DataReport").Value, rrcd4.Fields("idprogettorendiconto").Value)

    rrcd4.Update()

    ' The bank charge row is written only when Bankcharges is not empty. Its amount goes on the
    ' deposit side of C_ContoSpese.
    If IsNt(Bankcharges.Text) = False Then
      rrcd4.AddNew()
      rrcd4.Fields("dataTransazione").Value = Iddate.Text
      rrcd4.Fields("dataFattura").Value = Iddate.Text


      rrcd4.Fields("Description").Value = "Bank service charge to change currency"

      rrcd4.Fields("Ref_Nr").Value = ""
      rrcd4.Fields("idconto").Value = C_ContoSpese
      rrcd4.Fields("IdGruppo").Value = Conto_Collegato(rrcd4.Fields("idconto").Value)

      rrcd4.Fields("DataReport").Value = Iddate.Text
      rrcd4.Fields("Definito").Value = True
      rrcd4.Fields("Spunta").Value = 0
      rrcd4.Fields("Correzione").Value = 0

      If F_UsaBadge(rrcd4.Fields("idconto").Value) Then rrcd4.Fields("Badge").Value = N_Badge
      rrcd4.Fields("importodepositi").Value = 0
      rrcd4.Fields("importoprelievi").Value = 0


      rrcd4.Fields("europrelievi").Value = 0

      rrcd4.Fields("eurodepositi").Value = 0

      rrcd4.Fields("eurodepositi").Value = Bankcharges.Text

      rrcd4.Fields("europrelievi").Value = 0

      If rrcd4.Fields("eurodepositi").Value < 0 Then
        rrcd4.Fields("europrelievi").Value = rrcd4.Fields("eurodepositi").Value * -1
        rrcd4.Fields("eurodepositi").Value = 0
      End If

      If rrcd4.Fields("europrelievi").Value < 0 Then
        rrcd4.Fields("eurodepositi").Value = rrcd4.Fields("europrelievi").Value * -1
        rrcd4.Fields("europrelievi").Value = 0
      End If

      rrcd4.Fields("IdValuta").Value = 1001

      rrcd4.Fields("importodepositi").Value = rrcd4.Fields("eurodepositi").Value
      rrcd4.Fields("importoprelievi").Value = rrcd4.Fields("europrelievi").Value
      rrcd4.Fields("idsede").Value = Sede_Passaggio
      rrcd4.Fields("numerotransazione").Value = Numerotransazione_S.Text

      rrcd4.Fields("idsede").Value = Sede_Passaggio
      rrcd4.Fields("numerotransazione").Value = Idtr
      rrcd4.Fields("idprogettorendiconto").Value = C_ProgettoRendiconto
      ' Unlike the two change rows, which use the fixed project 10000001, this row takes its
      ' project from the project linked to the expense account.
      rrcd4.Fields("idprogetto").Value = Progetto_Collegato(rrcd4.Fields("idconto").Value)
      rrcd4.Fields("IdSedeCompetenza").Value = C_SedeC
      If IsNt(C_SedeAmm) Then C_SedeAmm = C_SedeC
      rrcd4.Fields("IdSedeAmm").Value = C_SedeAmm
      On Error GoTo SalvataggioNow
      rrcd4.Fields("DValuta").Value = 0
      rrcd4.Fields("AValuta").Value = 0
      rrcd4.Fields("DValuta").Value = rrcd4.Fields("importodepositi").Value * 0
      rrcd4.Fields("AValuta").Value = rrcd4.Fields("importoprelievi").Value * 0

      rrcd4.Fields("Darerendiconto").Value = rrcd4.Fields("importodepositi").Value * F_TassoRendiconto(StringaValuta(rrcd4.Fields("IdValuta").Value), rrcd4.Fields("DataReport").Value, rrcd4.Fields("idprogettorendiconto").Value)
      rrcd4.Fields("AvereRendiconto").Value = rrcd4.Fields("importoprelievi").Value * F_TassoRendiconto(StringaValuta(rrcd4.Fields("IdValuta").Value), rrcd4.Fields("DataReport").Value, rrcd4.Fields("idprogettorendiconto").Value)
      rrcd4.Fields("IsoValuta").Value = F_ValutaIso(F_ValutaReport(rrcd4.Fields("idprogettorendiconto").Value))
      rrcd4.Fields("TassoCambio").Value = 1 / F_TassoRendiconto(StringaValuta(rrcd4.Fields("IdValuta").Value), rrcd4.Fields("DataReport").Value, rrcd4.Fields("idprogettorendiconto").Value)


      rrcd4.Update()
    End If
    ' The number is written back so the form shows it. A later save from the same form then takes
    ' the delete-and-rewrite path, because the text box is no longer empty.
    rrcd4.Close()

    Numerotransazione_S.Text = Idtr
    Exit Sub


' Rows already written with Update stay in the table. Only a row still in add mode is cancelled,
' so the recordset is not left holding a half-filled new row. The captured exception is then
' rethrown unchanged to the caller.
SalvataggioNow:
    Dim ErroreLgg As Exception = Err.GetException()
    If rrcd4.State = ADODB.ObjectStateEnum.adStateOpen AndAlso rrcd4.EditMode = ADODB.EditModeEnum.adEditAdd Then rrcd4.CancelUpdate()
    Throw ErroreLgg



  End Sub


End Class
