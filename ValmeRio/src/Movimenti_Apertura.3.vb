' When shown, the form takes the date from F_DataEsercizio and fills its filter combo boxes with
' the contacts, currencies, projects, sites and accounts found in partitadoppia rows. Most of
' those lists are further limited to transactions that also hold a row on the account from
' Id_contoApertura. A second group of combos, whose names end in R, is filled in the same way from
' partitadoppiaApertureCanc. The form is then translated and its tables and totals are loaded.
' Finally each combo's text is set from a selection variable such as C_Conto or C_ContoR, and
' clicking TabControl2 repeats only that last step.
Partial Friend Class Movimenti_Apertura
    Inherits System.Windows.Forms.Form

    ''' <summary>
    ''' Declared WithEvents so that handlers in the class can attach to them with Handles; all six
    ''' are filled by the Shown handler.
    ''' </summary>
    Public WithEvents DcConto As System.Windows.Forms.ComboBox
    Public WithEvents DcBadge As System.Windows.Forms.ComboBox
    Public WithEvents DcSedeAmm As System.Windows.Forms.ComboBox
    Public WithEvents DCValute As System.Windows.Forms.ComboBox
    Public WithEvents DcSedeComp As System.Windows.Forms.ComboBox
    Public WithEvents DcProgetto As System.Windows.Forms.ComboBox


	Private Sub Movimenti_Apertura_Shown(sender As Object, e As EventArgs) Handles Me.Shown

		' Falls back to the partitadoppia table name when NomeContabilità has no value, because it
		' is concatenated as a table name into the EXISTS subqueries below.
		If IsNt(NomeContabilità) Then
			NomeContabilità = "Partitadoppia"
		End If
		' The three totals start at zero with two decimals, so 0 shows as 0.00 or 0,00 depending
		' on the regional settings.
		s_euro.Text = FormatNumber(0, 2)
		s_locale.Text = FormatNumber(0, 2)
		S_EuroSel.Text = FormatNumber(0, 2)
        ' Every DataTransazione filter below compares against this single date, so those lists
        ' only hold entries dated on it.
        Datac = F_DataEsercizio()
		' From here on a runtime error moves on to the next statement, so a failing query or
		' lookup does not stop the remaining steps.
		On Error Resume Next
		' Unless a later call changes it, the currency text lookup at the end of this handler uses
		' id 0.
		C_Valuta = 0

		sql = "SELECT  "
        sql += vbCrLf & "C.IdContatto"
        sql += vbCrLf & ", NomeSocietà "
        sql += vbCrLf & " From "
        sql += vbCrLf & " contatti AS C "
        ' This join matches on Badge rather than IdContatto, so DcBadge lists contacts linked by
        ' badge. GROUP BY reduces the many ledger rows for a contact to a single entry.
        sql += vbCrLf & " INNER JOIN partitadoppia AS P ON P.Badge = C.Badge"
        sql += vbCrLf & " WHERE DataTransazione = " & StringaData(Datac)
        sql += vbCrLf & " GROUP BY C.IdContatto , NomeSocietà "
        sql += vbCrLf & " ORDER BY NomeSocietà"
        CaricaCB(DcBadge, sql, "nomesocietà", "idcontatto")


        sql = "SELECT  "
        sql += vbCrLf & "C.IdContatto"
        sql += vbCrLf & ", NomeSocietà "
        sql += vbCrLf & " From "
        sql += vbCrLf & " contatti AS C "
        ' This is the same query as the one above, joined on IdContatto instead, and it fills
        ' DcContatto.
        sql += vbCrLf & " INNER JOIN partitadoppia AS P ON P.IdContatto = C.IdContatto"
        sql += vbCrLf & " WHERE DataTransazione = " & StringaData(Datac)
        sql += vbCrLf & " GROUP BY C.IdContatto , NomeSocietà "
        sql += vbCrLf & " ORDER BY NomeSocietà"
        CaricaCB(DcContatto, sql, "nomesocietà", "idcontatto")


        sql = " SELECT  P.IdValuta as idValuta ,"
        sql += vbCrLf & " valute.Descrizione as descrizione"
        sql += vbCrLf & " FROM  PartitaDoppia as p  "
        sql += vbCrLf & " INNER JOIN valute ON valute.Id = P.IdValuta"
        sql += vbCrLf & " WHERE DataTransazione = " & StringaData(Datac)
        ' The EXISTS keeps a currency only if the same NumeroTransazione and idsede also have a
        ' row on the opening account in the NomeContabilità table. For example, transaction 12 at
        ' site 3 counts only when some row for 12 at site 3 carries that account.
        sql += vbCrLf & " AND ( EXISTS"
        sql += vbCrLf & "           (SELECT NumeroTransazione FROM  " & NomeContabilità & " AS B "
        sql += vbCrLf & "               WHERE"
        sql += vbCrLf & "              (B.NumeroTransazione = P.NumeroTransazione"
        sql += vbCrLf & "                   and B.idsede = P.idsede)"
        sql += vbCrLf & "              and (b.idconto = " & Id_contoApertura()
        ' This line closes the idconto test, the subquery and the AND group in a single step.
        sql += vbCrLf & "          )))   "
        sql += vbCrLf & " GROUP BY  "
        sql += vbCrLf & " P.IdValuta,valute.Descrizione"
        sql += vbCrLf & " ORDER BY "
        sql += vbCrLf & " P.IdValuta, "
        sql += vbCrLf & " valute.Descrizione"
        CaricaCB(DCValute, sql, "Descrizione", "IdValuta")

        ' Projects are joined through Idprogettorendiconto and use the same date and
        ' opening-account filter as the currencies.
        sql = "SELECT id, titolobreve from progetti as V "
        sql += vbCrLf & " inner join partitadoppia as P  ON P.Idprogettorendiconto  = V.Id "
        sql += vbCrLf & " WHERE DataTransazione = " & StringaData(Datac)
        sql += vbCrLf & " AND ( EXISTS"
        sql += vbCrLf & "           (SELECT NumeroTransazione FROM  " & NomeContabilità & " AS B "
        sql += vbCrLf & "               WHERE"
        sql += vbCrLf & "              (B.NumeroTransazione = P.NumeroTransazione"
        sql += vbCrLf & "                   and B.idsede = P.idsede)"
        sql += vbCrLf & "              and (b.idconto = " & Id_contoApertura()
        sql += vbCrLf & "          )))   "
        sql += vbCrLf & " group by id, titolobreve "
        sql += vbCrLf & " order by titolobreve "
        CaricaCB(DcProgetto, sql, "titolobreve", "id")

        ' The competence sites here, and the administrative sites next, each alias their site
        ' column to idsede, which is the key column name passed to CaricaCB.
        sql = "SELECT  P.idSedeCompetenza as idsede,Città from elencosedi as V "
        sql += vbCrLf & " inner join Partitadoppia  as P  ON P.idSedeCompetenza  = V.IdSede "
        sql += vbCrLf & " WHERE DataTransazione = " & StringaData(Datac)
        sql += vbCrLf & " AND ( EXISTS"
        sql += vbCrLf & "           (SELECT NumeroTransazione FROM  " & NomeContabilità & " AS B "
        sql += vbCrLf & "               WHERE"
        sql += vbCrLf & "              (B.NumeroTransazione = P.NumeroTransazione"
        sql += vbCrLf & "                   and B.idsede = P.idsede)"
        sql += vbCrLf & "              and (b.idconto = " & Id_contoApertura()
        sql += vbCrLf & "          )))   "
        sql += vbCrLf & " group by P.idSedeCompetenza,Città "
        sql += vbCrLf & " order by città "
        CaricaCB(DcSedeComp, sql, "Città", "IdSede")


        sql = "SELECT  P.idSedeAmm AS idsede,Città from elencosedi as V "
        sql += vbCrLf & " inner join Partitadoppia  as P  ON P.idSedeAmm  = V.IdSede "
        sql += vbCrLf & " WHERE DataTransazione = " & StringaData(Datac)
        sql += vbCrLf & " AND ( EXISTS"
        sql += vbCrLf & "           (SELECT NumeroTransazione FROM  " & NomeContabilità & " AS B "
        sql += vbCrLf & "               WHERE"
        sql += vbCrLf & "              (B.NumeroTransazione = P.NumeroTransazione"
        sql += vbCrLf & "                   and B.idsede = P.idsede)"
        sql += vbCrLf & "              and (b.idconto = " & Id_contoApertura()
        sql += vbCrLf & "          )))   "
        sql += vbCrLf & " group by P.idSedeAmm,Città "
        sql += vbCrLf & " order by città "
        CaricaCB(DcSedeAmm, sql, "Città", "IdSede")

        ' Accounts have no date filter: they cover every transaction that touches the opening
        ' account. The NOT clause drops the opening account itself, so only its counter-accounts
        ' remain. The display text joins NomeConto and ContoReport with a space, and GROUP BY
        ' repeats that expression.
        sql = "SELECT P.IdConto, (C.NomeConto + ' ' + C.ContoReport) AS NomeConto "
        sql += vbCrLf & " FROM "
        sql += vbCrLf & " PARTITADOPPIA AS P "
        sql += vbCrLf & " inner JOIN conti  C ON P.idconto = C.Idconto"
        sql += vbCrLf & " WHERE ( EXISTS"
        sql += vbCrLf & "           (SELECT NumeroTransazione FROM  " & NomeContabilità & " AS B "
        sql += vbCrLf & "               WHERE"
        sql += vbCrLf & "              (B.NumeroTransazione = P.NumeroTransazione"
        sql += vbCrLf & "                   and B.idsede = P.idsede)"
        sql += vbCrLf & "              and (b.idconto = " & Id_contoApertura()
        sql += vbCrLf & "          )))   "
        sql += vbCrLf & "  AND NOT (P.idconto = " & Id_contoApertura() & ")"
        sql += vbCrLf & " group by P.IdConto, (C.NomeConto + ' ' + C.ContoReport)"
        sql += vbCrLf & " order by nomeconto"

        CaricaCB(DcConto, sql, "nomeconto", "idconto")



        ' RIGHE 
        sql = "SELECT id, titolobreve from progetti as V "
        ' The R lists read partitadoppiaApertureCanc, and here the EXISTS subquery reads that same
        ' table instead of NomeContabilità.
        sql += vbCrLf & " inner join partitadoppiaApertureCanc as P  ON P.Idprogettorendiconto  = V.Id "
        sql += vbCrLf & " WHERE DataTransazione = " & StringaData(Datac)
        sql += vbCrLf & " AND ( EXISTS"
        sql += vbCrLf & "           (SELECT NumeroTransazione FROM  partitadoppiaApertureCanc AS B "
        sql += vbCrLf & "               WHERE"
        sql += vbCrLf & "              (B.NumeroTransazione = P.NumeroTransazione"
        sql += vbCrLf & "                   and B.idsede = P.idsede)"
        sql += vbCrLf & "              and (b.idconto = " & Id_contoApertura()
        sql += vbCrLf & "          )))   "
        sql += vbCrLf & " group by id, titolobreve "
        sql += vbCrLf & " order by titolobreve "
        CaricaCB(DCProgettoR, sql, "titolobreve", "id")



        sql = "SELECT  "
        sql += vbCrLf & "C.IdContatto"
        sql += vbCrLf & ", NomeSocietà "
        sql += vbCrLf & " From "
        sql += vbCrLf & " contatti AS C "
        sql += vbCrLf & " INNER JOIN partitadoppiaApertureCanc AS P ON P.IdContatto = C.IdContatto"
        sql += vbCrLf & " WHERE DataTransazione = " & StringaData(Datac)
        sql += vbCrLf & " GROUP BY C.IdContatto , NomeSocietà "
        sql += vbCrLf & " ORDER BY NomeSocietà"
        CaricaCB(DcContattoR, sql, "nomesocietà", "idcontatto")


        sql = "SELECT P.IdConto, (C.NomeConto + ' ' + C.ContoReport) AS NomeConto "
        sql += vbCrLf & " FROM "
        sql += vbCrLf & " partitadoppiaApertureCanc AS P "
        sql += vbCrLf & " inner JOIN conti  C ON P.idconto = C.Idconto"
        ' Accounts on the R side take every row of partitadoppiaApertureCanc except the opening
        ' account, with neither a date nor an EXISTS filter.
        sql += vbCrLf & "  WHERE NOT (P.idconto = " & Id_contoApertura() & ")"
        sql += vbCrLf & " group by P.IdConto, (C.NomeConto + ' ' + C.ContoReport)"
        sql += vbCrLf & " order by nomeconto"

        CaricaCB(DcContoR, sql, "nomeconto", "idconto")

        ' These lookups use the same name expressions as the list queries, so each text matches
        ' the display of the item for C_progettoR, C_ContoR or C_ContattoR.
        DCProgettoR.Text = CaricaValore("progetti", "titolobreve", "id", C_progettoR)
        DcContoR.Text = CaricaValore("conti", "Nomeconto + ' ' + contoreport", "idconto", C_ContoR)
        DcContattoR.Text = CaricaValore("Contatti", "NomeSocietà", "idContatto", C_ContattoR)

        ' The client language id is stored in ApriDbSede.Stringa just before the form is
        ' translated.
        ApriDbSede.Stringa = Id_LinguaClient
        TraduciFormMovimenti_Apertura()
        ' Loading, resizing, saving and row counting run after the combos are filled and before
        ' the non-R texts are set. Those texts therefore reflect the selection variables as they
        ' stand after these calls.
        CaricaTabella()
		CaricaTabellaTotali()
		RidimensionaSaldi()
		RidimensionaR()
		SalvaAperture()
		ContaRighe()
		' Each text is looked up from its id; for example, C_Conto becomes the NomeConto plus
		' ContoReport text that DcConto lists.
		DcProgetto.Text = CaricaValore("progetti", "titolobreve", "id", C_progetto)
		DcSedeComp.Text = CaricaValore("elencosedi", "città", "idsede", C_SedeComp)
		DcSedeAmm.Text = CaricaValore("elencosedi", "città", "idsede", C_SedeAmm)
		DcConto.Text = CaricaValore("conti", "Nomeconto + ' ' + contoreport", "idconto", C_Conto)
		DCValute.Text = CaricaValore("valute", "descrizione", "id", C_Valuta)
		DcContatto.Text = CaricaValore("Contatti", "NomeSocietà", "idContatto", C_Contatto)

	End Sub

	''' <summary>
	''' Reapplies the lookups from the end of the Shown handler and ignores any errors, so the
	''' combos show names for the current selection variables.
	''' </summary>
	Private Sub TabControl2_Click(sender As Object, e As EventArgs) Handles TabControl2.Click
		On Error Resume Next
		DcProgetto.Text = CaricaValore("progetti", "titolobreve", "id", C_progetto)
		DcSedeComp.Text = CaricaValore("elencosedi", "città", "idsede", C_SedeComp)
		DcSedeAmm.Text = CaricaValore("elencosedi", "città", "idsede", C_SedeAmm)
		DcConto.Text = CaricaValore("conti", "Nomeconto + ' ' + contoreport", "idconto", C_Conto)
		DCValute.Text = CaricaValore("valute", "descrizione", "id", C_Valuta)
		DcContatto.Text = CaricaValore("Contatti", "NomeSocietà", "idContatto", C_Contatto)


		' The R combos are refreshed in the same way from their own variables.
		DCProgettoR.Text = CaricaValore("progetti", "titolobreve", "id", C_progettoR)
		DcContoR.Text = CaricaValore("conti", "Nomeconto + ' ' + contoreport", "idconto", C_ContoR)
		DcContattoR.Text = CaricaValore("Contatti", "NomeSocietà", "idContatto", C_ContattoR)

	End Sub

End Class
