' Posts a year-end accrual adjustment as double-entry rows in the partitadoppia table, all inside
' one database transaction on cn. RegistraRR takes its amounts, currency, project and proceeds
' account from the current record of rrcd0. On the closing date it writes a pair of rows: the
' proceeds account on the Dare side and C_ContoRiscP on the Avere side. Unless RadioB2 or RadioB3
' is checked, it then takes a new entry number and writes the mirror pair dated the next day,
' reversing the first entry. The shared globals iii, N_TransRR1 and N_TransRR2 carry the entry
' numbers, rrcd4 is the output recordset, and rrcd0 must already be on the wanted record before
' the call.
Partial Module ChiusurPerFineEsModuliReg

	''' <summary>
	''' C_Comp becomes IdSedeCompetenza on every row, and also IdSedeAmm when rrcd0's loco is 1.
	''' RadioB2 and RadioB3 are typed Object, so their Checked property is resolved at run time and
	''' they must be objects that expose it.
	''' </summary>
	Public Sub RegistraRR(C_Comp As Double, RadioB2 As Object, RadioB3 As Object)
		'registra differenza fra reporttrate e rato precedente e posta in rendiconto
		'se RadioB2 o radiob3 è selezionato allora non deve fare l'inversione contabile
		'---------------------------------------------------------------------
		On Error GoTo errorHandler
		' Holds the day after the closing date as text and is converted back to a Date in i before
		' the reversal rows use it.
		Dim DataSer0 As String

		Dim i As Date
		' Set only after BeginTrans succeeds, so the error handler rolls back only a transaction
		' that was really opened.
		Dim TransAperta As Boolean = False

		' iii is read right after this call as the entry number shared by both rows of the first
		' pair, and it is shown in NumRegRisc.
		AggiornaProgressivoPrimaNota(iii)
        ChiusurPerFineEs.NumRegRisc.Text = iii
        Sede_Passaggio = Identificasede.Id_SedeGlobale

        ' N_TransRR1 is filled only when IsNt reports it as unset, so across calls it keeps the
        ' first entry number. N_TransRR2 is overwritten every time and ends up holding the latest
        ' one.
        If IsNt(N_TransRR1) Then
            N_TransRR1 = iii  'serve in stampa
        End If
        N_TransRR2 = iii 'serve in stampa

        ' The query only opens rrcd4 as an updatable keyset with pessimistic locking so AddNew can
        ' append rows. None of the rows it reads are used.
        Tbloutput1 = "select * from partitadoppia where idtransazione =0"
        ' The transaction starts before any row is added, so all rows written by this call are
        ' committed together or rolled back together.
        cn.BeginTrans()
        TransAperta = True
        rrcd4.Open(Tbloutput1, cn, ADODB.CursorTypeEnum.adOpenKeyset, ADODB.LockTypeEnum.adLockPessimistic)

        With rrcd4
            .AddNew()
            .Fields("idsede").Value = Identificasede.Id_SedeGlobale
            .Fields("numerotransazione").Value = iii
            .Fields("dataTransazione").Value = ChiusurPerFineEs.DataTransazione.Text
            .Fields("DataReport").Value = ChiusurPerFineEs.DataTransazione.Text
            .Fields("DataFattura").Value = ChiusurPerFineEs.DataTransazione.Text
            .Fields("Description").Value = ChiusurPerFineEs.DescrRisc.Text
            .Fields("Ref_Nr").Value = ""
            .Fields("IdSedeCompetenza").Value = C_Comp
            ' The administering site follows the competence site only when loco is 1. Any other
            ' value forces site 1.
            If rrcd0.Fields("loco").Value = 1 Then
                .Fields("IdSedeAmm").Value = C_Comp
            Else
                .Fields("IdSedeAmm").Value = 1
            End If
            .Fields("idprogettorendiconto").Value = rrcd0.Fields("idprogetto").Value
            .Fields("IdValuta").Value = rrcd0.Fields("IdValuta").Value

            ' The first row books the proceeds account from rrcd0. IdGruppo and idprogetto are
            ' then derived from whichever account was just set.
            .Fields("idconto").Value = rrcd0.Fields("IdContoProventi").Value
            .Fields("IdGruppo").Value = Conto_Collegato(.Fields("idconto").Value)
            .Fields("idContatto").Value = 0
            ' Badge and contact are filled only for accounts that F_UsaBadge and F_UsaContatto
            ' accept. Otherwise idContatto stays 0 and Badge is not touched.
            If F_UsaBadge(.Fields("idconto").Value) Then .Fields("Badge").Value = N_Badge
            If F_UsaContatto(.Fields("idconto").Value) Then .Fields("IdContatto").Value = C_contattoRR
            .Fields("idprogetto").Value = Progetto_Collegato(.Fields("idconto").Value)
            .Fields("Spunta").Value = 0
            .Fields("Correzione").Value = 1
            .Fields("Definito").Value = 1
            ' Every amount field is zeroed first, so any field not set again below is stored as 0.
            .Fields("importodepositi").Value = 0
            .Fields("importoprelievi").Value = 0
            .Fields("eurodepositi").Value = 0
            .Fields("europrelievi").Value = 0
            .Fields("DValuta").Value = 0
            .Fields("AValuta").Value = 0
            .Fields("Darerendiconto").Value = 0
            .Fields("AvereRendiconto").Value = 0


            ' The first row goes on the deposit and Dare side. ReportRateo feeds the importo and
            ' rendiconto fields, while Rateo feeds the euro fields.
            .Fields("importodepositi").Value = rrcd0.Fields("ReportRateo").Value
            .Fields("importoprelievi").Value = 0
            .Fields("eurodepositi").Value = rrcd0.Fields("Rateo").Value
            .Fields("europrelievi").Value = 0
            .Fields("Darerendiconto").Value = rrcd0.Fields("ReportRateo").Value
            .Fields("AvereRendiconto").Value = 0
            .Fields("IsoValuta").Value = rrcd0.Fields("IsoValuta").Value
            'gestione importi negativi e invertiti
            'per ora non gestisco i depositi e prelievi su banca , ma solo il totale percio ho importorate=importodepositi
            If .Fields("europrelievi").Value < 0 Then
                .Fields("eurodepositi").Value = .Fields("europrelievi").Value * -1
                .Fields("europrelievi").Value = 0
            End If
            If .Fields("eurodepositi").Value < 0 Then
                .Fields("europrelievi").Value = .Fields("eurodepositi").Value * -1
                .Fields("eurodepositi").Value = 0
            End If
            If .Fields("importodepositi").Value < 0 Then
                .Fields("importoprelievi").Value = .Fields("importodepositi").Value * -1
                .Fields("importodepositi").Value = 0
            End If
            If .Fields("importoprelievi").Value < 0 Then
                .Fields("importodepositi").Value = .Fields("importoprelievi").Value * -1
                .Fields("importoprelievi").Value = 0
            End If
            If .Fields("AvereRendiconto").Value < 0 Then
                .Fields("DareRendiconto").Value = .Fields("AvereRendiconto").Value * -1
                .Fields("AvereRendiconto").Value = 0
            End If
            If .Fields("DareRendiconto").Value < 0 Then
                .Fields("AvereRendiconto").Value = .Fields("DareRendiconto").Value * -1
                .Fields("DareRendiconto").Value = 0
            End If
            ' For currency 1001 the importo fields are overwritten with the euro ones. With
            ' ReportRateo 120 and Rateo 100, importodepositi becomes 100 while Darerendiconto
            ' stays 120.
            If .Fields("IdValuta").Value = 1001 Then
                .Fields("ImportoDepositi").Value = .Fields("eurodepositi").Value
                .Fields("importoprelievi").Value = .Fields("europrelievi").Value
            End If
            ' The exchange rate is always stored as 1, whatever IdValuta is.
            .Fields("TassoCambio").Value = 1
        End With
        ' Saves the new row through Cn_rcd1Update before the next AddNew starts the counter-row.
        Cn_rcd1Update(rrcd4)


        With rrcd4
            .AddNew()
            .Fields("idsede").Value = Identificasede.Id_SedeGlobale
            .Fields("numerotransazione").Value = iii
            .Fields("dataTransazione").Value = ChiusurPerFineEs.DataTransazione.Text
            .Fields("DataReport").Value = ChiusurPerFineEs.DataTransazione.Text
            .Fields("DataFattura").Value = ChiusurPerFineEs.DataTransazione.Text
            .Fields("Description").Value = ChiusurPerFineEs.DescrRisc.Text
            .Fields("Ref_Nr").Value = ""
            .Fields("IdSedeCompetenza").Value = C_Comp
            If rrcd0.Fields("loco").Value = 1 Then
                .Fields("IdSedeAmm").Value = C_Comp
            Else
                .Fields("IdSedeAmm").Value = 1
            End If
            .Fields("idprogettorendiconto").Value = rrcd0.Fields("idprogetto").Value
            .Fields("IdValuta").Value = rrcd0.Fields("IdValuta").Value
            ' The second row carries the same amounts on the fixed account C_ContoRiscP, with its
            ' own badge, contact, group and project lookups.
            .Fields("idconto").Value = C_ContoRiscP
            .Fields("IdGruppo").Value = Conto_Collegato(.Fields("idconto").Value)
            .Fields("idContatto").Value = 0
            If F_UsaBadge(C_ContoRiscP) Then .Fields("Badge").Value = N_Badge
            If F_UsaContatto(C_ContoRiscP) Then .Fields("IdContatto").Value = C_contattoRR
            .Fields("idprogetto").Value = Progetto_Collegato(.Fields("idconto").Value)
            .Fields("Spunta").Value = 0
            .Fields("Correzione").Value = 1
            .Fields("Definito").Value = 1
            .Fields("importodepositi").Value = 0
            .Fields("importoprelievi").Value = 0
            .Fields("eurodepositi").Value = 0
            .Fields("europrelievi").Value = 0
            .Fields("DValuta").Value = 0
            .Fields("AValuta").Value = 0
            .Fields("Darerendiconto").Value = 0
            .Fields("AvereRendiconto").Value = 0


            .Fields("importodepositi").Value = 0
            ' The amounts go on the prelievi and Avere side here, so this row balances the first
            ' one. Negative values flip back to the deposit and Dare side through the same checks.
            .Fields("importoprelievi").Value = rrcd0.Fields("ReportRateo").Value
            .Fields("eurodepositi").Value = 0
            .Fields("europrelievi").Value = rrcd0.Fields("Rateo").Value
            .Fields("Darerendiconto").Value = 0
            .Fields("AvereRendiconto").Value = rrcd0.Fields("ReportRateo").Value
            .Fields("IsoValuta").Value = rrcd0.Fields("IsoValuta").Value
            'gestione importi negativi e invertiti
            'per ora non gestisco i depositi e prelievi su banca , ma solo il totale percio ho importorate=importodepositi
            If .Fields("europrelievi").Value < 0 Then
                .Fields("eurodepositi").Value = .Fields("europrelievi").Value * -1
                .Fields("europrelievi").Value = 0
            End If
            If .Fields("eurodepositi").Value < 0 Then
                .Fields("europrelievi").Value = .Fields("eurodepositi").Value * -1
                .Fields("eurodepositi").Value = 0
            End If
            If .Fields("importodepositi").Value < 0 Then
                .Fields("importoprelievi").Value = .Fields("importodepositi").Value * -1
                .Fields("importodepositi").Value = 0
            End If
            If .Fields("importoprelievi").Value < 0 Then
                .Fields("importodepositi").Value = .Fields("importoprelievi").Value * -1
                .Fields("importoprelievi").Value = 0
            End If
            If .Fields("AvereRendiconto").Value < 0 Then
                .Fields("DareRendiconto").Value = .Fields("AvereRendiconto").Value * -1
                .Fields("AvereRendiconto").Value = 0
            End If
            If .Fields("DareRendiconto").Value < 0 Then
                .Fields("AvereRendiconto").Value = .Fields("DareRendiconto").Value * -1
                .Fields("DareRendiconto").Value = 0
            End If
            If .Fields("IdValuta").Value = 1001 Then
                .Fields("ImportoDepositi").Value = .Fields("eurodepositi").Value
                .Fields("importoprelievi").Value = .Fields("europrelievi").Value
            End If
            .Fields("TassoCambio").Value = 1
        End With
        Cn_rcd1Update(rrcd4)

        ' rrcd4 is closed before P_AggiornaLoco, which receives the entry number and the current
        ' site after each pair is written.
        rrcd4.Close()
        P_AggiornaLoco(iii, Identificasede.Id_SedeGlobale)
        ' When either option is checked, only the closing pair is kept, and the transaction is
        ' committed without any reversal.
        If RadioB2.Checked Or RadioB3.Checked Then
            'alllora non fa inversione e quindi non registra nulla e basta
            cn.CommitTrans()
            Exit Sub

        End If
        ' DateSerial rolls an overflowing day into the next month or year, so day 31 of month 12
        ' gives day 1 of month 1 of the following year. The Date result is converted to text
        ' because DataSer0 is a String.
        DataSer0 = DateSerial(Year(CDate(ChiusurPerFineEs.DataTransazione.Text)), Month(CDate(ChiusurPerFineEs.DataTransazione.Text)), Day(CDate(ChiusurPerFineEs.DataTransazione.Text)) + 1)

        'e poi fa la contro registrazione per riportarlo su rendiconto vuoto
        i = CDate(DataSer0)


        '------------------------
        Tbloutput1 = "select * from partitadoppia where idtransazione =0"
        ' rrcd4 is reopened on the same connection, so the reversal rows join the transaction that
        ' is still open.
        rrcd4.Open(Tbloutput1, cn, ADODB.CursorTypeEnum.adOpenKeyset, ADODB.LockTypeEnum.adLockPessimistic)


        ' The reversal gets its own entry number. On this pass N_TransRR1 is already set and stays
        ' as it is, while N_TransRR2 takes the reversal's number.
        AggiornaProgressivoPrimaNota(iii)

        ChiusurPerFineEs.NumRegRisc.Text = iii
        Sede_Passaggio = Identificasede.Id_SedeGlobale

        If IsNt(N_TransRR1) Then
            N_TransRR1 = iii  'serve in stampa
        End If
        N_TransRR2 = iii 'serve in stampa

        With rrcd4
            .AddNew()
            .Fields("idsede").Value = Identificasede.Id_SedeGlobale
            .Fields("numerotransazione").Value = iii
            ' The reversal rows are dated the day after the closing, and the transaction, report
            ' and invoice dates all use i.
            .Fields("dataTransazione").Value = i
            .Fields("DataReport").Value = i
            .Fields("DataFattura").Value = i

            .Fields("Description").Value = ChiusurPerFineEs.DescrRisc.Text
            .Fields("Ref_Nr").Value = ""
            .Fields("IdSedeCompetenza").Value = C_Comp
            If rrcd0.Fields("loco").Value = 1 Then
                .Fields("IdSedeAmm").Value = C_Comp
            Else
                .Fields("IdSedeAmm").Value = 1
            End If
            .Fields("idprogettorendiconto").Value = rrcd0.Fields("idprogetto").Value
            .Fields("IdValuta").Value = rrcd0.Fields("IdValuta").Value

            ' The reversal's first row puts C_ContoRiscP on the Dare side, the opposite of its
            ' Avere posting in the closing pair.
            .Fields("idconto").Value = C_ContoRiscP
            .Fields("IdGruppo").Value = Conto_Collegato(.Fields("IdConto").Value)
            .Fields("idContatto").Value = 0
            If F_UsaBadge(C_ContoRiscP) Then .Fields("Badge").Value = N_Badge
            If F_UsaContatto(C_ContoRiscP) Then .Fields("idContatto").Value = C_contattoRR
            .Fields("idprogetto").Value = Progetto_Collegato(.Fields("idconto").Value)
            .Fields("Spunta").Value = 0
            .Fields("Correzione").Value = 1
            .Fields("Definito").Value = 1
            .Fields("importodepositi").Value = 0
            .Fields("importoprelievi").Value = 0
            .Fields("eurodepositi").Value = 0
            .Fields("europrelievi").Value = 0
            .Fields("DValuta").Value = 0
            .Fields("AValuta").Value = 0
            .Fields("Darerendiconto").Value = 0
            .Fields("AvereRendiconto").Value = 0


            ' The amounts are the same as in the closing pair, and they pass through the same sign
            ' and currency-1001 rules, so each reversal row exactly mirrors its original.
            .Fields("importodepositi").Value = rrcd0.Fields("ReportRateo").Value
            .Fields("importoprelievi").Value = 0
            .Fields("eurodepositi").Value = rrcd0.Fields("Rateo").Value
            .Fields("europrelievi").Value = 0
            .Fields("Darerendiconto").Value = rrcd0.Fields("ReportRateo").Value
            .Fields("AvereRendiconto").Value = 0
            .Fields("IsoValuta").Value = rrcd0.Fields("IsoValuta").Value
            'gestione importi negativi e invertiti
            'per ora non gestisco i depositi e prelievi su banca , ma solo il totale percio ho importorate=importodepositi
            If .Fields("europrelievi").Value < 0 Then
                .Fields("eurodepositi").Value = .Fields("europrelievi").Value * -1
                .Fields("europrelievi").Value = 0
            End If
            If .Fields("eurodepositi").Value < 0 Then
                .Fields("europrelievi").Value = .Fields("eurodepositi").Value * -1
                .Fields("eurodepositi").Value = 0
            End If
            If .Fields("importodepositi").Value < 0 Then
                .Fields("importoprelievi").Value = .Fields("importodepositi").Value * -1
                .Fields("importodepositi").Value = 0
            End If
            If .Fields("importoprelievi").Value < 0 Then
                .Fields("importodepositi").Value = .Fields("importoprelievi").Value * -1
                .Fields("importoprelievi").Value = 0
            End If
            If .Fields("AvereRendiconto").Value < 0 Then
                .Fields("DareRendiconto").Value = .Fields("AvereRendiconto").Value * -1
                .Fields("AvereRendiconto").Value = 0
            End If
            If .Fields("DareRendiconto").Value < 0 Then
                .Fields("AvereRendiconto").Value = .Fields("DareRendiconto").Value * -1
                .Fields("DareRendiconto").Value = 0
            End If
            If .Fields("IdValuta").Value = 1001 Then
                .Fields("ImportoDepositi").Value = .Fields("eurodepositi").Value
                .Fields("importoprelievi").Value = .Fields("europrelievi").Value
            End If
            .Fields("TassoCambio").Value = 1
        End With
        Cn_rcd1Update(rrcd4)


        With rrcd4
            .AddNew()
            .Fields("idsede").Value = Identificasede.Id_SedeGlobale
            .Fields("numerotransazione").Value = iii
            .Fields("dataTransazione").Value = i
            .Fields("DataReport").Value = i
            .Fields("DataFattura").Value = i
            .Fields("Description").Value = ChiusurPerFineEs.DescrRisc.Text
            .Fields("Ref_Nr").Value = ""
            .Fields("IdSedeCompetenza").Value = C_Comp
            If rrcd0.Fields("loco").Value = 1 Then
                .Fields("IdSedeAmm").Value = C_Comp
            Else
                .Fields("IdSedeAmm").Value = 1
            End If
            .Fields("idprogettorendiconto").Value = rrcd0.Fields("idprogetto").Value
            .Fields("IdValuta").Value = rrcd0.Fields("IdValuta").Value

            ' The last row puts the proceeds account on the Avere side, cancelling its Dare
            ' posting of the previous day.
            .Fields("idconto").Value = rrcd0.Fields("IdContoProventi").Value
            .Fields("IdGruppo").Value = Conto_Collegato(.Fields("idconto").Value)
            .Fields("idContatto").Value = 0
            If F_UsaBadge(.Fields("idconto").Value) Then .Fields("Badge").Value = N_Badge
            If F_UsaContatto(.Fields("idconto").Value) Then .Fields("IdContatto").Value = C_contattoRR
            .Fields("idprogetto").Value = Progetto_Collegato(.Fields("idconto").Value)
            .Fields("Spunta").Value = 0
            .Fields("Correzione").Value = 1
            .Fields("Definito").Value = 1
            .Fields("importodepositi").Value = 0
            .Fields("importoprelievi").Value = 0
            .Fields("eurodepositi").Value = 0
            .Fields("europrelievi").Value = 0
            .Fields("DValuta").Value = 0
            .Fields("AValuta").Value = 0
            .Fields("Darerendiconto").Value = 0
            .Fields("AvereRendiconto").Value = 0


            .Fields("importodepositi").Value = 0
            .Fields("importoprelievi").Value = rrcd0.Fields("ReportRateo").Value
            .Fields("eurodepositi").Value = 0
            .Fields("europrelievi").Value = rrcd0.Fields("Rateo").Value
            .Fields("Darerendiconto").Value = 0
            .Fields("AvereRendiconto").Value = rrcd0.Fields("ReportRateo").Value
            .Fields("IsoValuta").Value = rrcd0.Fields("IsoValuta").Value
            'gestione importi negativi e invertiti
            'per ora non gestisco i depositi e prelievi su banca , ma solo il totale percio ho importorate=importodepositi
            If .Fields("europrelievi").Value < 0 Then
                .Fields("eurodepositi").Value = .Fields("europrelievi").Value * -1
                .Fields("europrelievi").Value = 0
            End If
            If .Fields("eurodepositi").Value < 0 Then
                .Fields("europrelievi").Value = .Fields("eurodepositi").Value * -1
                .Fields("eurodepositi").Value = 0
            End If
            If .Fields("importodepositi").Value < 0 Then
                .Fields("importoprelievi").Value = .Fields("importodepositi").Value * -1
                .Fields("importodepositi").Value = 0
            End If
            If .Fields("importoprelievi").Value < 0 Then
                .Fields("importodepositi").Value = .Fields("importoprelievi").Value * -1
                .Fields("importoprelievi").Value = 0
            End If
            If .Fields("AvereRendiconto").Value < 0 Then
                .Fields("DareRendiconto").Value = .Fields("AvereRendiconto").Value * -1
                .Fields("AvereRendiconto").Value = 0
            End If
            If .Fields("DareRendiconto").Value < 0 Then
                .Fields("AvereRendiconto").Value = .Fields("DareRendiconto").Value * -1
                .Fields("DareRendiconto").Value = 0
            End If
            If .Fields("IdValuta").Value = 1001 Then
                .Fields("ImportoDepositi").Value = .Fields("eurodepositi").Value
                .Fields("importoprelievi").Value = .Fields("europrelievi").Value
            End If
            .Fields("TassoCambio").Value = 1
        End With
        Cn_rcd1Update(rrcd4)

        rrcd4.Close()

        ' The second P_AggiornaLoco call uses the reversal's entry number, so each entry number is
        ' passed once.
        P_AggiornaLoco(iii, Identificasede.Id_SedeGlobale)
        ' The commit is reached only after all four rows are saved, which makes the closing and
        ' its reversal permanent together.
        cn.CommitTrans()

        ' Leaves the method before the handler, which would otherwise run on success and roll back
        ' the committed work.
        Exit Sub
' Any error shows its message, stops the posting, closes rrcd4, rolls back every row this call
' wrote and passes the error on to the caller, so no partial transaction is left.
errorHandler:
        ' The exception is captured before MsgBox and the cleanup calls, so those calls cannot
        ' replace the error that is thrown at the end.
        Dim exErr As Exception = Err.GetException()
        MsgBox(Err.Description)
        If rrcd4.State = ADODB.ObjectStateEnum.adStateOpen Then
            ' A row left half-filled by AddNew is cancelled first, so that Close does not fail on
            ' a pending edit.
            If rrcd4.EditMode <> ADODB.EditModeEnum.adEditNone Then rrcd4.CancelUpdate()
            rrcd4.Close()
        End If
        If TransAperta Then cn.RollbackTrans()
        Throw exErr
        
    End Sub

End Module
