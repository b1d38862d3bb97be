' Moves the balance of the current source row rrcd0 to a new project, site and currency by writing
' two double-entry transactions of two rows each into partitadoppia, then links them in
' partitadoppiaCollegate. In the first transaction the amount goes on the deposit side of rrcd0's
' account and on the withdrawal side of a transitory account, keeping rrcd0's project, sites and
' currency. The second transaction reverses the sides, with the transitory account on the deposit
' side and rrcd0's account on the withdrawal side, tagged with the project, sites and currency
' passed in. The amounts come from the shared importo, Euro and DValuta, the numbers from iii, and
' rows go through the shared rrcd4 recordset, which must already be open when the routine starts.
Imports ADODB
Imports System.Data.OleDb
Imports System.Management

Partial Friend Class ChiusuraPatrimonialiCAuto
    Inherits System.Windows.Forms.Form
	''' <summary>
	''' The four ByRef parameters are only read here and set the dimensions of the second
	''' transaction. rrcd4 gets AddNew before any Open in this routine and is closed at the end, so
	''' the caller must open it again before every call.
	''' </summary>
	Private Sub ChiudiSaldi(ByRef C_Progetto As Double, ByRef C_Sede As Double, ByRef C_SedeAmm As Double, ByRef C_Valuta As Double)

        ' The routine returns without writing anything when IsNt holds for both Euro and importo.
        ' A non-zero DValuta on its own does not stop this early exit.
        If IsNt(Euro) And IsNt(importo) Then
            Exit Sub
        End If

        On Error GoTo ErrorHandler

		' The first transaction's rows are numbered with iii as it stands after this call.
		AggiornaProgressivoPrimaNota(iii)
		Nr_Record.Text = iii
		Sede_Passaggio = Id_SedeGlobale

        ' Inizio is set only the first time and Fine on every transaction, so across several calls
        ' they hold the first and last numbers written.
        If IsNt(Inizio) Then Inizio = iii
		' Kept for the link record written at the end of the routine.
		N_TransL1 = iii
		Fine = iii

        With rrcd4
            .AddNew()
            .Fields("idsede").VALUE  = Id_SedeGlobale
            .Fields("numerotransazione").VALUE = iii
            .Fields("dataTransazione").VALUE  = DataReg.Text
            .Fields("DataReport").VALUE  = DataReg.Text
            .Fields("Description").VALUE  = Descrizione.Text
            .Fields("Ref_Nr").VALUE  = ""

            ' Row 1 is on rrcd0's own account, and its group is copied from rrcd0 rather than
            ' looked up.
            .Fields("idconto").VALUE  = rrcd0.Fields("idconto").VALUE
            .Fields("IdGruppo").VALUE  = rrcd0.Fields("IdGruppo").VALUE


            .Fields("idContatto").VALUE = 0
            ' The contact is copied only when rrcd0 has one and F_Anagrafica accepts the account.
            ' VB's And evaluates both sides, so F_Anagrafica runs even when there is no contact.
            If Not IsNt(rrcd0.Fields("idContatto").VALUE) And F_Anagrafica(.Fields("idconto").VALUE) Then .Fields("idContatto").VALUE = rrcd0.Fields("idContatto").VALUE
            If F_UsaBadge(.Fields("idconto").VALUE) Then .Fields("Badge").VALUE = rrcd0.Fields("Badge").VALUE
            .Fields("IdSedeCompetenza").VALUE  = rrcd0.Fields("IdSedeCompetenza").VALUE
            .Fields("IdSedeAmm").VALUE  = rrcd0.Fields("IdSedeAmm").VALUE
            .Fields("idprogettorendiconto").VALUE  = rrcd0.Fields("idprogettorendiconto").VALUE
            .Fields("IdValuta").VALUE  = rrcd0.Fields("IdValuta").VALUE
            ' The project is derived from the account through Progetto_Collegato, while
            ' idprogettorendiconto above is copied from rrcd0.
            .Fields("idprogetto").VALUE  = Progetto_Collegato(.Fields("idconto").VALUE )

            .Fields("Spunta").VALUE  = 0
            .Fields("Correzione").VALUE  = 0

            ' -1 is the value VB uses for True.
            .Fields("Definito").VALUE  = -1
            .Fields("importodepositi").VALUE  = 0
            .Fields("importoprelievi").VALUE  = 0
            .Fields("eurodepositi").VALUE  = 0
            .Fields("europrelievi").VALUE  = 0

            .Fields("DValuta").VALUE  = 0
            .Fields("AValuta").VALUE  = 0
            .Fields("Darerendiconto").VALUE  = 0
            .Fields("AvereRendiconto").VALUE  = 0


            ' All three amounts start on the deposit side, and the checks below move any negative
            ' value to the other column as a positive one.
            .Fields("importodepositi").VALUE  = importo
            .Fields("importoprelievi").VALUE  = 0

            .Fields("eurodepositi").VALUE  = Euro
            .Fields("europrelievi").VALUE  = 0

            .Fields("DValuta").VALUE  = DValuta
            .Fields("AValuta").VALUE  = 0


            ' Each pair is tested opposite side first, so a value just moved over is positive and
            ' is not moved back. Example: importo = -120 gives importodepositi 0 and
            ' importoprelievi 120. In this row AValuta is still 0 here, so only the DValuta test
            ' can fire.
            If (.Fields("AValuta").VALUE  < 0) Then
                .Fields("DValuta").VALUE  = .Fields("AValuta").VALUE  * (-1)
                .Fields("AValuta").VALUE  = 0
            End If
            If (.Fields("DValuta").VALUE  < 0) Then
                .Fields("AValuta").VALUE  = .Fields("DValuta").VALUE  * (-1)
                .Fields("DValuta").VALUE  = 0
            End If


            If (.Fields("europrelievi").VALUE  < 0) Then
                .Fields("eurodepositi").VALUE  = .Fields("europrelievi").VALUE  * (-1)
                .Fields("europrelievi").VALUE  = 0
            End If
            If (.Fields("eurodepositi").VALUE  < 0) Then
                .Fields("europrelievi").VALUE  = .Fields("eurodepositi").VALUE  * (-1)
                .Fields("eurodepositi").VALUE  = 0
            End If

            If (.Fields("importoprelievi").VALUE  < 0) Then
                .Fields("importodepositi").VALUE  = .Fields("importoprelievi").VALUE  * (-1)
                .Fields("importoprelievi").VALUE  = 0
            End If
            If (.Fields("importodepositi").VALUE  < 0) Then
                .Fields("importoprelievi").VALUE  = .Fields("importodepositi").VALUE  * (-1)
                .Fields("importodepositi").VALUE  = 0
            End If


            ' When IdValuta is 1001, the local amount columns are overwritten with the euro ones
            ' after normalisation. Example: Euro 80 and importo 95 both end as 80 on the deposit
            ' side.
            If (.Fields("IdValuta").VALUE  = 1001) Then
                .Fields("importodepositi").VALUE  = .Fields("eurodepositi").VALUE
                .Fields("importoprelievi").VALUE  = .Fields("europrelievi").VALUE
            End If

            .Fields("Darerendiconto").VALUE  = 0
            .Fields("AvereRendiconto").VALUE  = 0


            ' The ISO code comes from the report currency of the rendiconto project, and the
            ' exchange rate is fixed at 1.
            .Fields("IsoValuta").VALUE  = F_ValutaIso(F_ValutaReport(.Fields("idprogettorendiconto").VALUE ))
            .Fields("TassoCambio").VALUE  = 1
        End With

		' Each row is written by Cn_rcd1Update before the next AddNew.
		Cn_rcd1Update(rrcd4)

		' Row 2 is the offsetting withdrawal of the same amounts on the transitory account.
		With rrcd4
			.AddNew()
			.Fields("idsede").VALUE  = (Id_SedeGlobale)
			.Fields("numerotransazione").VALUE = (iii)
			.Fields("dataTransazione").VALUE  = (DataReg.Text)
			.Fields("DataReport").VALUE  = (DataReg.Text)
			.Fields("Description").VALUE  = (Descrizione.Text)
			.Fields("Ref_Nr").VALUE  = ("")

			.Fields("idContatto").VALUE  = (0)
			' A checked Check2 selects F_IdContoTransitorioE, otherwise F_IdContoTransitorio. The
			' same test at 229 makes both transactions use the same transitory account.
			If (Check2.CheckState  = 1) Then
				.Fields("idconto").VALUE  = (F_IdContoTransitorioE)
			Else
				.Fields("idconto").VALUE  = (F_IdContoTransitorio)
			End If


            ' The group comes from Conto_Collegato because this account differs from rrcd0's.
            .Fields("IdGruppo").VALUE  = Conto_Collegato(.Fields("idconto").VALUE )
			If F_UsaBadge(.Fields("idconto").VALUE ) Then .Fields("Badge").VALUE  = (rrcd0.Fields("Badge").VALUE )


			.Fields("idprogettorendiconto").VALUE  = (rrcd0.Fields("idprogettorendiconto").VALUE )

			.Fields("IdSedeCompetenza").VALUE  = (rrcd0.Fields("IdSedeCompetenza").VALUE )
			.Fields("IdSedeAmm").VALUE  = (rrcd0.Fields("IdSedeAmm").VALUE )
			.Fields("IdValuta").VALUE  = (rrcd0.Fields("IdValuta").VALUE )
            .Fields("idprogetto").VALUE = Progetto_Collegato(.Fields("idconto").VALUE)

			.Fields("Spunta").VALUE  = (0)
			.Fields("Correzione").VALUE  = (0)

			.Fields("Definito").VALUE  = (-1)
			.Fields("importodepositi").VALUE  = (0)
			.Fields("importoprelievi").VALUE  = (0)
			.Fields("eurodepositi").VALUE  = (0)
			.Fields("europrelievi").VALUE  = (0)

			.Fields("DValuta").VALUE  = (0)
			.Fields("AValuta").VALUE  = (0)
			.Fields("Darerendiconto").VALUE  = (0)
			.Fields("AvereRendiconto").VALUE  = (0)


			.Fields("importodepositi").VALUE  = (0)
			' The amounts mirror row 1. With importo 100, row 1 deposits 100 and this row
			' withdraws 100, and a negative importo swaps both rows alike.
			.Fields("importoprelievi").VALUE  = (importo)
			.Fields("eurodepositi").VALUE  = (0)
			.Fields("europrelievi").VALUE  = (Euro)
			.Fields("AValuta").VALUE  = (DValuta)
            If (.Fields("europrelievi").VALUE  < 0) Then
				.Fields("eurodepositi").VALUE  = .Fields("europrelievi").VALUE  * (-1)
				.Fields("europrelievi").VALUE  = (0)
			End If
            If (.Fields("eurodepositi").VALUE  < 0) Then
				.Fields("europrelievi").VALUE  = .Fields("eurodepositi").VALUE  * (-1)
				.Fields("eurodepositi").VALUE  = (0)
			End If

            If (.Fields("importoprelievi").VALUE  < 0) Then
				.Fields("importodepositi").VALUE  = .Fields("importoprelievi").VALUE  * (-1)
				.Fields("importoprelievi").VALUE  = (0)
			End If
            If (.Fields("importodepositi").VALUE  < 0) Then
				.Fields("importoprelievi").VALUE  = .Fields("importodepositi").VALUE  * (-1)
				.Fields("importodepositi").VALUE  = (0)
			End If

            ' Here AValuta holds the value, so it is the one normalised first.
            If (.Fields("AValuta").VALUE  < 0) Then
				.Fields("DValuta").VALUE  = .Fields("AValuta").VALUE  * (-1)
				.Fields("AValuta").VALUE  = (0)
			End If
            If (.Fields("DValuta").VALUE  < 0) Then
				.Fields("AValuta").VALUE  = .Fields("DValuta").VALUE  * (-1)
				.Fields("DValuta").VALUE  = (0)
			End If


            If (.Fields("IdValuta").VALUE  = 1001) Then
				.Fields("importodepositi").VALUE  = .Fields("eurodepositi").VALUE
				.Fields("importoprelievi").VALUE  = .Fields("europrelievi").VALUE
			End If

			.Fields("Darerendiconto").VALUE  = (0)
			.Fields("AvereRendiconto").VALUE  = (0)


			.Fields("IsoValuta").VALUE  = (F_ValutaIso(F_ValutaReport(.Fields("idprogettorendiconto").VALUE )))
			.Fields("TassoCambio").VALUE  = (1)
		End With

		Cn_rcd1Update(rrcd4)

		' Closing rrcd4 ends the first transaction before the number changes, and it is reopened
		' at 219.
		rrcd4.Close()

		' Called once per completed transaction, with its number and site.
		P_AggiornaLoco(iii, Id_SedeGlobale)

		' A new number for the second transaction; Inizio is already set, so only Fine and
		' N_TransL2 follow it.
		AggiornaProgressivoPrimaNota(iii)
		Nr_Record.Text = iii
		Sede_Passaggio = Id_SedeGlobale

        If IsNt(Inizio) Then Inizio = iii
		Fine = iii
		N_TransL2 = iii

		' The query only serves to open an updatable keyset recordset on partitadoppia for AddNew.
		sql = "select * from partitadoppia where idtransazione =0"
		rrcd4.Open(sql, cn, ADODB.CursorTypeEnum.adOpenKeyset, ADODB.LockTypeEnum.adLockPessimistic)
		With rrcd4
			' Row 3 is the deposit on the transitory account under the new dimensions.
			.AddNew()
			.Fields("idsede").VALUE  = (Id_SedeGlobale)
			.Fields("numerotransazione").VALUE = (iii)
			.Fields("dataTransazione").VALUE  = (DataReg.Text)
			.Fields("DataReport").VALUE  = (DataReg.Text)
			.Fields("Description").VALUE  = (Descrizione.Text)
			.Fields("Ref_Nr").VALUE  = ("")

			If (Check2.CheckState  = 1) Then
				.Fields("idconto").VALUE  = (F_IdContoTransitorioE)
			Else
				.Fields("idconto").VALUE  = (F_IdContoTransitorio)
			End If


            .Fields("IdGruppo").VALUE  = Conto_Collegato(.Fields("idconto").VALUE )


			.Fields("idContatto").VALUE  = (0)


			If F_UsaBadge(.Fields("idconto").VALUE ) Then
				.Fields("Badge").VALUE  = (rrcd0.Fields("Badge").VALUE )
			End If


            .Fields("idprogetto").VALUE = Progetto_Collegato(.Fields("idconto").VALUE)


            ' From here the project, sites and currency come from the parameters, not from rrcd0.
            ' This is the difference from the first transaction.
            .Fields("idprogettorendiconto").VALUE  = C_Progetto


            ' Example: C_Progetto 10000001 takes the competence site from Sede_progetto, while
            ' C_Progetto 500 uses C_Sede.
            If C_Progetto > 10000000.1 Then
                .Fields("IdSedeCompetenza").VALUE  = Sede_progetto(C_Progetto)

            Else
				.Fields("IdSedeCompetenza").VALUE  = C_Sede
			End If


			.Fields("IdSedeAmm").VALUE  = C_SedeAmm


			' The 1001 test at 319 therefore checks the target currency, not rrcd0's.
			.Fields("IdValuta").VALUE  = C_Valuta


			.Fields("Spunta").VALUE  = (0)
			.Fields("Correzione").VALUE  = (0)




			.Fields("Definito").VALUE  = (-1)
			.Fields("importodepositi").VALUE  = (0)
			.Fields("importoprelievi").VALUE  = (0)
			.Fields("eurodepositi").VALUE  = (0)
			.Fields("europrelievi").VALUE  = (0)

			.Fields("DValuta").VALUE  = (0)
			.Fields("AValuta").VALUE  = (0)
			.Fields("Darerendiconto").VALUE  = (0)
			.Fields("AvereRendiconto").VALUE  = (0)


			.Fields("importodepositi").VALUE  = (importo)
			.Fields("importoprelievi").VALUE  = (0)
			.Fields("eurodepositi").VALUE  = (Euro)
			.Fields("europrelievi").VALUE  = (0)
			.Fields("DValuta").VALUE  = (DValuta)
			.Fields("AValuta").VALUE  = (0)
            If (.Fields("europrelievi").VALUE  < 0) Then
				.Fields("eurodepositi").VALUE  = .Fields("europrelievi").VALUE  * (-1)
				.Fields("europrelievi").VALUE  = (0)
			End If
            If (.Fields("eurodepositi").VALUE  < 0) Then
				.Fields("europrelievi").VALUE  = .Fields("eurodepositi").VALUE  * (-1)
				.Fields("eurodepositi").VALUE  = (0)
			End If

            If (.Fields("importoprelievi").VALUE  < 0) Then
				.Fields("importodepositi").VALUE  = .Fields("importoprelievi").VALUE  * (-1)
				.Fields("importoprelievi").VALUE  = (0)
			End If
            If (.Fields("importodepositi").VALUE  < 0) Then
				.Fields("importoprelievi").VALUE  = .Fields("importodepositi").VALUE  * (-1)
				.Fields("importodepositi").VALUE  = (0)
			End If

            If (.Fields("AValuta").VALUE  < 0) Then
				.Fields("DValuta").VALUE  = .Fields("AValuta").VALUE  * (-1)
				.Fields("AValuta").VALUE  = (0)
			End If
            If (.Fields("DValuta").VALUE  < 0) Then
				.Fields("AValuta").VALUE  = .Fields("DValuta").VALUE  * (-1)
				.Fields("DValuta").VALUE  = (0)
			End If


            If (.Fields("IdValuta").VALUE  = 1001) Then
				.Fields("importodepositi").VALUE  = .Fields("eurodepositi").VALUE
				.Fields("importoprelievi").VALUE  = .Fields("europrelievi").VALUE
			End If

			.Fields("Darerendiconto").VALUE  = (0)
			.Fields("AvereRendiconto").VALUE  = (0)


			' The ISO code follows C_Progetto's report currency, so it can differ from the first
			' transaction's.
			.Fields("IsoValuta").VALUE  = (F_ValutaIso(F_ValutaReport(.Fields("idprogettorendiconto").VALUE )))
			.Fields("TassoCambio").VALUE  = (1)
        End With

        Cn_rcd1Update(rrcd4)

        ' Row 4 withdraws the amount from rrcd0's account under the new dimensions and closes the
        ' second transaction.
        With rrcd4
            .AddNew()
            .Fields("idsede").VALUE  = (Id_SedeGlobale)
            .Fields("numerotransazione").VALUE = (iii)
            .Fields("dataTransazione").VALUE  = (DataReg.Text)
            .Fields("DataReport").VALUE  = (DataReg.Text)
            .Fields("Description").VALUE  = (Descrizione.Text)
            .Fields("Ref_Nr").VALUE  = ("")


            .Fields("idconto").VALUE  = (rrcd0.Fields("idconto").VALUE )


            ' Unlike row 1, the group is looked up through Conto_Collegato instead of copied from
            ' rrcd0.
            .Fields("IdGruppo").VALUE  = Conto_Collegato(rrcd0.Fields("idconto").VALUE )


            .Fields("idContatto").VALUE  = (0)
            ' The contact rule is the same as row 1.
            If Not IsNt(rrcd0.Fields("idContatto").VALUE) And F_Anagrafica(.Fields("idconto").VALUE) Then .Fields("idContatto").VALUE = (rrcd0.Fields("idContatto").VALUE)
            If F_UsaBadge(.Fields("idconto").VALUE ) Then .Fields("Badge").VALUE  = rrcd0.Fields("Badge").VALUE

            .Fields("idprogetto").VALUE = Progetto_Collegato(.Fields("idconto").VALUE)


            .Fields("idprogettorendiconto").VALUE  = C_Progetto


            If C_Progetto > 10000000.1 Then
                .Fields("IdSedeCompetenza").VALUE  = Sede_progetto(C_Progetto)

            Else
                .Fields("IdSedeCompetenza").VALUE  = C_Sede
            End If

            .Fields("IdSedeAmm").VALUE  = C_SedeAmm


            .Fields("IdValuta").VALUE  = C_Valuta


            .Fields("Spunta").VALUE  = (0)
            .Fields("Correzione").VALUE  = (0)




            .Fields("Definito").VALUE  = (-1)
            .Fields("importodepositi").VALUE  = (0)
            .Fields("importoprelievi").VALUE  = (0)
            .Fields("eurodepositi").VALUE  = (0)
            .Fields("europrelievi").VALUE  = (0)

            .Fields("DValuta").VALUE  = (0)
            .Fields("AValuta").VALUE  = (0)
            .Fields("Darerendiconto").VALUE  = (0)
            .Fields("AvereRendiconto").VALUE  = (0)


            .Fields("importodepositi").VALUE  = (0)
            .Fields("importoprelievi").VALUE  = (importo)
            ' eurodepositi is not assigned here and stays at the 0 set above, unless normalisation
            ' moves a value into it.
            .Fields("europrelievi").VALUE  = (Euro)
            .Fields("AValuta").VALUE  = (DValuta)
            If (.Fields("europrelievi").VALUE  < 0) Then
                .Fields("eurodepositi").VALUE  = .Fields("europrelievi").VALUE  * (-1)
                .Fields("europrelievi").VALUE  = (0)
            End If
            If (.Fields("eurodepositi").VALUE  < 0) Then
                .Fields("europrelievi").VALUE  = .Fields("eurodepositi").VALUE  * (-1)
                .Fields("eurodepositi").VALUE  = (0)
            End If
            If (.Fields("importoprelievi").VALUE  < 0) Then
                .Fields("importodepositi").VALUE  = .Fields("importoprelievi").VALUE  * (-1)
                .Fields("importoprelievi").VALUE  = (0)
            End If
            If (.Fields("importodepositi").VALUE  < 0) Then
                .Fields("importoprelievi").VALUE  = .Fields("importodepositi").VALUE  * (-1)
                .Fields("importodepositi").VALUE  = (0)
            End If
            If (.Fields("AValuta").VALUE  < 0) Then
                .Fields("DValuta").VALUE  = .Fields("AValuta").VALUE  * (-1)
                .Fields("AValuta").VALUE  = (0)
            End If
            If (.Fields("DValuta").VALUE  < 0) Then
                .Fields("AValuta").VALUE  = .Fields("DValuta").VALUE  * (-1)
                .Fields("DValuta").VALUE  = (0)
            End If


            If (.Fields("IdValuta").VALUE  = 1001) Then
                .Fields("importodepositi").VALUE  = .Fields("eurodepositi").VALUE
                .Fields("importoprelievi").VALUE  = .Fields("europrelievi").VALUE
            End If

            .Fields("Darerendiconto").VALUE  = (0)
            .Fields("AvereRendiconto").VALUE  = (0)


            .Fields("IsoValuta").VALUE  = (F_ValutaIso(F_ValutaReport(.Fields("idprogettorendiconto").VALUE )))
            .Fields("TassoCambio").VALUE  = (1)
        End With
        Cn_rcd1Update(rrcd4)
		' After this close the caller must reopen rrcd4 before the next call.
		rrcd4.Close()

		P_AggiornaLoco(iii, Id_SedeGlobale)



		'Doppia Collegata
		With rrcd1

			' Looks for an existing link record for the first transaction at this site.
			sql = "select * from partitadoppiaCollegate"
			sql = sql & vbCrLf & " where numerotransazione = " & N_TransL1
			sql = sql & vbCrLf & " and  idsede = " & Id_SedeGlobale
			.Open(sql, cn, ADODB.CursorTypeEnum.adOpenKeyset, ADODB.LockTypeEnum.adLockPessimistic)
			' A record is added only when none exists, and the form name is stored cut to 100
			' characters. An existing record is reused and overwritten.
			If .EOF Then
				.AddNew()
				.Fields("idsede").VALUE  = Id_SedeGlobale
				.Fields("Form").VALUE  = Strings.Left(Me.Name, 100)
			End If
			' All four number columns are reset, so a reused record loses any NumeroTransazione2
			' and NumeroTransazione3 it had.
			.Fields("numerotransazione").VALUE = (0)
			.Fields("NumeroTransazione1").VALUE = (0)
			.Fields("NumeroTransazione2").VALUE = (0)
			.Fields("NumeroTransazione3").VALUE = (0)

			' The first transaction goes in numerotransazione and the second in
			' NumeroTransazione1. Either stays 0 if IsNt holds for it.
			If IsNt(N_TransL1) = False Then .Fields("numerotransazione").VALUE  = N_TransL1
			If IsNt(N_TransL2) = False Then .Fields("NumeroTransazione1").VALUE  = N_TransL2
			.Update()
			.Close()
		End With
		Exit Sub

ErrorHandler:
		MsgBox(Err.Description)
		' Any error shows its description and stops the routine: the pending row is cancelled and
		' the recordsets are closed, so no further rows or link record are written.
		Resume Annulla
Annulla:
		' Errors are ignored from here, since either recordset may already be closed or have no
		' pending row to cancel.
		On Error Resume Next
		rrcd4.CancelUpdate()
		rrcd4.Close()
		rrcd1.CancelUpdate()
		rrcd1.Close()
	End Sub
End Class
