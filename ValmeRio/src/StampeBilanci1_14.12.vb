' Builds the database objects that the printed ledger and project-analysis reports read from. Two
' methods rebuild the StampaRegistrazione view over partitadoppia, with filters chosen from their
' arguments. The other two prepare work tables, one on the temporary connection cn_temp and one on
' the main connection cn. Every method assembles its statements in the shared variable sql, so
' each statement must be executed before the next one overwrites it. Both view methods drop and
' recreate the same view, so the last one called decides what StampaRegistrazione returns.
Partial Module StampeBilanci1_14

    ''' <summary>
    ''' Rebuilds StampaRegistrazione with one row per partitadoppia movement that has a positive
    ''' deposit. Rows are limited by a transaction number range or, failing that, by transaction
    ''' date, and optionally by sede and reporting project. The parameters are ByRef, but none of
    ''' them is assigned here.
    ''' </summary>
    Public Sub CreaStampaSerieRegistrazionePdDataTransazione(ByRef numerotransazione As Double, _
                                     ByRef NumeroFine As Double, _
                                     ByRef Sn As Boolean, _
                                     ByRef C_Sede As Double, _
                                     ByRef C_Progetto As Double, _
                                     ByRef C_Conto As Double, _
                                     Optional ByVal DataInizio As String = "", _
                                     Optional ByVal DataFine As String = "")

        On Error Resume Next
        ' This handler replaces the Resume Next above. The handler shows the error and then does
        ' Resume Next, so a failing statement is reported and the method carries on.
        On Error GoTo Err_Renamed

        ' Set unconditionally here, while CreaStampaSerieRegistrazionePdConto fills it only when
        ' IsNt holds for it, so after this line the shared NomeContabilità is "Partitadoppia".
        NomeContabilità = "Partitadoppia"

        ' Drops the previous view so that the CREATE VIEW below does not collide with an existing
        ' object of the same name.
        sql = "drop view StampaRegistrazione"
        EseguiSqlComm(sql)

        sql = " CREATE VIEW [StampaRegistrazione] AS ("
        sql = sql & vbCrLf & " SELECT     "
        sql = sql & vbCrLf & " partitadoppia.idTransazione "
        sql = sql & vbCrLf & ", partitadoppia.NumeroTransazione "
        sql = sql & vbCrLf & ", partitadoppia.idsede as idSede"
        sql = sql & vbCrLf & ", partitadoppia.DataTransazione"
        sql = sql & vbCrLf & ", partitadoppia.DataReport"
        sql = sql & vbCrLf & ", partitadoppia.idprogetto"
        sql = sql & vbCrLf & ", partitadoppia.Ref_nr"
        sql = sql & vbCrLf & ", partitadoppia.idGruppo"       ' codice mastrino
        sql = sql & vbCrLf & ", partitadoppia.numerofatturaacquisto"
        sql = sql & vbCrLf & ", partitadoppia.datafattura"
        sql = sql & vbCrLf & ", partitadoppia.Description as description"
        sql = sql & vbCrLf & ", conti.ContoReport"
        sql = sql & vbCrLf & ", conti.Descrizione"
        sql = sql & vbCrLf & ", valute.Descrizione AS Valuta"
        ' Amount is deposits minus withdrawals, so ImportoDepositi 250 with ImportoPrelievi 40
        ' gives 210. AmountEuro is DareRendiconto minus AvereRendiconto on the same row, computed
        ' the same way.
        sql = sql & vbCrLf & ", partitadoppia.ImportoDepositi - partitadoppia.ImportoPrelievi AS Amount"
        sql = sql & vbCrLf & ", partitadoppia.DareRendiconto - partitadoppia.AvereRendiconto AS AmountEuro"
        sql = sql & vbCrLf & ", progetti.TitoloBreve"
        sql = sql & vbCrLf & ", contatti.NomeSocietà AS Fornitore"
        sql = sql & vbCrLf & ", partitadoppia.IsoValuta "
        sql = sql & vbCrLf & ", partitadoppia.NrPr "
        sql = sql & vbCrLf & " From "
        sql = sql & vbCrLf & "  Partitadoppia "
        ' The INNER JOINs drop movements that have no matching account or reporting project. The
        ' LEFT joins keep movements that have no currency or contact, leaving Valuta or Fornitore
        ' NULL.
        sql = sql & vbCrLf & " INNER JOIN conti ON Partitadoppia.IDConto = conti.IdConto "
        sql = sql & vbCrLf & " left JOIN valute ON Partitadoppia.IdValuta = valute.Id "
        sql = sql & vbCrLf & " INNER JOIN progetti ON Partitadoppia.idprogettorendiconto = progetti.ID "
        sql = sql & vbCrLf & " LEFT OUTER JOIN contatti ON Partitadoppia.IDContatto = contatti.IdContatto"
        sql = sql & vbCrLf & " Where "

        ' Exactly one base condition is chosen: a start only gives an open range, a start and an
        ' end give BETWEEN, no start but a DataInizio gives a date range, and anything else gives
        ' 1=1. A NumeroFine without a start falls through to the date or 1=1 case and is ignored.
        If Not IsNt(numerotransazione) And IsNt(NumeroFine) Then
            ' Using > together with start minus 1 includes the start number itself when numbers
            ' are whole, so a start of 45 produces NumeroTransazione > 44.
            sql = sql & vbCrLf & "(NumeroTransazione > " & numerotransazione - 1 & " )"
        Else

            If Not IsNt(numerotransazione) And Not IsNt(NumeroFine) Then

                ' BETWEEN includes both ends, so 45 and 60 select the 16 numbers from 45 to 60.
                sql = sql & vbCrLf & " (NumeroTransazione between " & numerotransazione _
                      & " and " & NumeroFine & " )"
            Else

                ' The date strings are converted with CDate and turned into SQL literals by
                ' StringaData. DataFine is read whenever DataInizio passes this test.
                If IsNt(numerotransazione) And Not IsNt(DataInizio) Then
                    sql = sql & vbCrLf & " (DataTransazione between " & StringaData(CDate(DataInizio)) _
                          & " and " & StringaData(CDate(DataFine)) & " )"
                Else
                    ' 1=1 keeps the WHERE clause valid so the AND clauses below can always be
                    ' appended, and it leaves the view unfiltered by number or date.
                    sql = sql & vbCrLf & " (1=1)"
                End If

            End If

        End If


        ' Each optional filter adds its own AND. When IsNt holds for the value, nothing is added
        ' and the view spans every sede or project.
        If Not IsNt(C_Sede) Then
            sql = sql & vbCrLf & " AND "
            sql = sql & vbCrLf & " (partitadoppia.idsede = " & C_Sede & " )"
        End If

        If Not IsNt(C_Progetto) Then
            sql = sql & vbCrLf & " AND "
            ' Filters on idprogettorendiconto, the column joined to progetti, not on
            ' partitadoppia.idprogetto.
            sql = sql & vbCrLf & " (idprogettorendiconto = " & C_Progetto & " )"
        End If

        ' With Sn true, a row needs a positive deposit and an account that is either in mastro 4
        ' or in mastro 3 with idgruppi starting with B. With Sn false, only the positive deposit
        ' is required.
        If Sn Then
            sql = sql & vbCrLf & " AND (( Importodepositi >0)"
            sql = sql & vbCrLf & " and ((conti.idmastro= 4) OR " _
                & " ((conti.IdMastro = 3) AND (conti.idgruppi LIKE 'B%'))))"

        Else
            sql = sql & vbCrLf & " AND (  Importodepositi >0)"
        End If
        ' Closes the parenthesis opened after CREATE VIEW ... AS.
        sql = sql & vbCrLf & " ) "


        ' The CREATE runs on cn directly, while the drop above goes through EseguiSqlComm. The
        ' view exists again only once this statement succeeds.
        cn.Execute(sql)
        ' Keeps normal flow from falling into the handler below.
        Exit Sub

Err_Renamed:
        MsgBox(Err.Description)
        Resume Next
    End Sub

    ''' <summary>
    ''' Rebuilds the same StampaRegistrazione view with the same columns and joins, but always
    ''' filters by reporting project. It also adds a DataReport range and an account filter on top
    ''' of the number range. Here numerotransazione is passed ByVal.
    ''' </summary>
    Public Sub CreaStampaSerieRegistrazionePdConto(ByRef DataInizio As Date, _
                                      ByRef DataFine As Date, _
                                      ByVal numerotransazione As Double, _
                                      ByRef NumeroFine As Double, _
                                      ByRef Sn As Boolean, _
                                      ByRef C_Sede As Double, _
                                      ByRef C_Progetto As Double, _
                                      ByRef C_Conto As Double)
        'Crea una vista che permette la stampa delle registrazioni da bilancio gestionale per PROGETTO

        On Error GoTo Err_Renamed
        ' Fills the shared NomeContabilità only when IsNt holds for it, so a value already set by
        ' an earlier caller is kept.
        If IsNt(NomeContabilità) Then NomeContabilità = "Partitadoppia"

        sql = "drop view StampaRegistrazione"
        EseguiSqlComm(sql)
        sql = " CREATE VIEW [StampaRegistrazione] AS ("
        sql = sql & vbCrLf & " SELECT     "
        sql = sql & vbCrLf & " partitadoppia.idTransazione "
        sql = sql & vbCrLf & ", partitadoppia.NumeroTransazione "
        sql = sql & vbCrLf & ", partitadoppia.idsede as idSede"
        sql = sql & vbCrLf & ", partitadoppia.DataTransazione"
        sql = sql & vbCrLf & ", partitadoppia.DataReport"
        sql = sql & vbCrLf & ", partitadoppia.idprogetto"
        sql = sql & vbCrLf & ", partitadoppia.Ref_nr"
        sql = sql & vbCrLf & ", partitadoppia.idGruppo"       ' codice mastrino
        sql = sql & vbCrLf & ", partitadoppia.numerofatturaacquisto"
        sql = sql & vbCrLf & ", partitadoppia.datafattura"
        sql = sql & vbCrLf & ", partitadoppia.Description as description"
        sql = sql & vbCrLf & ", conti.ContoReport"
        sql = sql & vbCrLf & ", conti.Descrizione"
        sql = sql & vbCrLf & ", valute.Descrizione AS Valuta"
        sql = sql & vbCrLf & ", (partitadoppia.ImportoDepositi - partitadoppia.ImportoPrelievi) AS Amount"
        sql = sql & vbCrLf & ", (partitadoppia.DareRendiconto - partitadoppia.AvereRendiconto) AS AmountEuro"
        sql = sql & vbCrLf & ", progetti.TitoloBreve"
        sql = sql & vbCrLf & ", contatti.NomeSocietà AS Fornitore"
        sql = sql & vbCrLf & ", partitadoppia.IsoValuta "
        sql = sql & vbCrLf & ", partitadoppia.NrPr "
        sql = sql & vbCrLf & " From partitadoppia"
        sql = sql & vbCrLf & " INNER JOIN conti ON   partitadoppia.IDConto = conti.IdConto "
        sql = sql & vbCrLf & " left JOIN valute ON  partitadoppia.IdValuta = valute.Id "
        sql = sql & vbCrLf & " INNER JOIN  progetti ON  partitadoppia.idprogettorendiconto = progetti.ID "
        sql = sql & vbCrLf & " LEFT OUTER JOIN  contatti ON  partitadoppia.IDContatto = contatti.IdContatto"
        sql = sql & vbCrLf & " Where "
        ' The project condition has no IsNt check, so C_Progetto is always part of the WHERE
        ' clause. Because this condition opens the WHERE, every later filter starts with AND and
        ' no 1=1 placeholder is needed.
        sql = sql & vbCrLf & " partitadoppia.idprogettorendiconto = " & C_Progetto
        ' A NumeroFine given without a start adds no number filter at all. With a start only,
        ' numbers from the start onward are kept.
        If IsNt(NumeroFine) And Not IsNt(numerotransazione) Then
            sql = sql & vbCrLf & " AND "
            ' Here the start number itself is included. For example, 120 lists from 120 onward.
            sql = sql & vbCrLf & " partitadoppia.NumeroTransazione > " & numerotransazione - 1
        Else
            If Not IsNt(NumeroFine) And Not IsNt(numerotransazione) Then
                sql = sql & vbCrLf & " AND "
                ' BETWEEN includes both ends, so 120 and 125 cover the six numbers from 120 to
                ' 125.
                sql = sql & vbCrLf & " partitadoppia.NumeroTransazione between " & numerotransazione _
                & " and " & NumeroFine
            End If
        End If

        ' Dates filter on DataReport rather than DataTransazione, and they are combined with any
        ' number range instead of replacing it. Both dates must pass IsNt for the range to be
        ' added.
        If Not IsNt(DataInizio) And Not IsNt(DataFine) Then
            sql = sql & vbCrLf & " AND "
            sql = sql & vbCrLf & " partitadoppia.DataReport between  " & StringaData(DataInizio) & " and " & StringaData(DataFine)
        End If

        If Not IsNt(C_Sede) Then
            sql = sql & vbCrLf & " AND "
            sql = sql & vbCrLf & " partitadoppia.idsede = " & C_Sede
        End If


        ' Narrows the view to one account when IsNt does not hold for C_Conto.
        If Not IsNt(C_Conto) Then
            sql = sql & vbCrLf & " AND "
            sql = sql & vbCrLf & " partitadoppia.idconto = " & C_Conto
        End If

        ' Same mastro rule as in CreaStampaSerieRegistrazionePdDataTransazione: with Sn true,
        ' mastro 4 or mastro 3 with idgruppi starting with B, always with a positive deposit.
        If Sn Then
            sql = sql & vbCrLf & " AND (( Importodepositi >0)"
            sql = sql & vbCrLf & " and ((conti.idmastro= 4) OR " _
                & " ((conti.IdMastro = 3) AND (conti.idgruppi LIKE 'B%'))))"

        Else
            sql = sql & vbCrLf & " AND (Importodepositi >0)"
        End If
        ' Closes the parenthesis opened after CREATE VIEW ... AS.
        sql = sql & vbCrLf & " )"
        ' Runs the CREATE through EseguiSqlComm, the same helper used for the drop above.
        EseguiSqlComm(sql)

        On Error Resume Next
        Exit Sub
Err_Renamed:
        ' Shows the error description, then Resume Next continues with the statement after the one
        ' that failed. If the drop succeeded but the create failed, no StampaRegistrazione view is
        ' left.
        MsgBox(Err.Description)
        Resume Next
    End Sub

    ''' <summary>
    ''' Prepares three project-analysis work tables on cn_temp, creating each one if it is missing
    ''' and emptying it in every case. Apri_SCTemp is called before any statement runs on cn_temp.
    ''' </summary>
    Public Sub CreaTabelleAnalisiProgetti(Optional ByRef Anno As Integer = 0)

        ' With Resume Next, failures are passed over without a message. A CREATE TABLE on a table
        ' that already exists fails, and execution goes on to that table's DELETE.
        On Error Resume Next
        Apri_SCTemp()

        On Error Resume Next

        ' Budget, quota and fund columns default to 0, while the three date columns are nullable
        ' smalldatetime. The quota columns are Decimal(9,2), so they hold at most 9999999.99.
        sql = " CREATE Table [EstrazioneSpesoEBudgetTotale] ( "
        sql = sql & vbCrLf & " IdAutonumber int not null Identity(1,1), "
        sql = sql & vbCrLf & " IdStato int not null default 1, "
        sql = sql & vbCrLf & " TitoloBreve nvarchar(50) null, "
        sql = sql & vbCrLf & " Budget Decimal(18,2) not null default 0, "
        sql = sql & vbCrLf & " IdDateStart smalldatetime  Null, "
        sql = sql & vbCrLf & " IdDateEnd smalldatetime  Null, "
        sql = sql & vbCrLf & " IdDateProroga smalldatetime  Null, "
        sql = sql & vbCrLf & " BudgetRealizzato  Decimal(18,2) not null default 0, "
        sql = sql & vbCrLf & " ImponibileForfait Decimal(18,2) not null default 0,"
        sql = sql & vbCrLf & " percForfait Decimal(9,2) not null default 0, "
        sql = sql & vbCrLf & " quotaong Decimal(9,2) not null default 0, "
        sql = sql & vbCrLf & " QuotaTerzi Decimal(9,2) not null default 0, "
        sql = sql & vbCrLf & " QuotaVal Decimal(9,2) not null default 0,"
        sql = sql & vbCrLf & " IdProgetto Int Null, "
        sql = sql & vbCrLf & " FondiInviati Decimal(18,2) not null default 0,"
        sql = sql & vbCrLf & " FondiRicevuti Decimal(18,2) not null default 0,"
        sql = sql & vbCrLf & " Introiti Decimal(18,2) not null default 0,"
        sql = sql & vbCrLf & " SpesoLoco Decimal(18,2) not null default 0,"
        sql = sql & vbCrLf & " PagatoLoco Decimal(18,2) not null default 0,"
        sql = sql & vbCrLf & " ApportoOng Decimal(18,2) not null default 0,"
        sql = sql & vbCrLf & " ApportoTerzi Decimal(18,2) not null default 0,"
        sql = sql & vbCrLf & " FondoApportoONG Decimal(18,2) not null default 0,"
        sql = sql & vbCrLf & " FondoApportoTerzi Decimal(18,2) not null default 0,"
        sql = sql & vbCrLf & " DebitiSad Decimal(18,2) not null default 0)"


        cn_temp.Execute(sql)

        ' Emptying with DELETE keeps the identity counter, so IdAutonumber keeps rising across
        ' runs instead of restarting at 1.
        sql = " delete from [EstrazioneSpesoEBudgetTotale] "
        cn_temp.Execute(sql)

        ' Same columns as the table above plus Anno, for per-year figures. PagatoLoco and
        ' SpesoLoco come in the opposite order, which matters to any INSERT that lists no columns.
        sql = " CREATE Table [EstrazioneSpesoEBudgetTotaleAnno] ("
        sql = sql & vbCrLf & " IdAutonumber int not null Identity(1,1), "
        sql = sql & vbCrLf & " Anno int null, "
        sql = sql & vbCrLf & " IdStato int not null default 1, "
        sql = sql & vbCrLf & " TitoloBreve nvarchar(50) null,"
        sql = sql & vbCrLf & " Budget Decimal(18,2) not null default 0, "
        sql = sql & vbCrLf & " IdDateStart smalldatetime  Null, "
        sql = sql & vbCrLf & " IdDateEnd smalldatetime  Null, "
        sql = sql & vbCrLf & " IdDateProroga smalldatetime  Null, "
        sql = sql & vbCrLf & " BudgetRealizzato Decimal(18,2) not null default 0, "
        sql = sql & vbCrLf & " ImponibileForfait Decimal(18,2) not null default 0,"
        sql = sql & vbCrLf & " percForfait Decimal(9,2) not null default 0, "
        sql = sql & vbCrLf & " quotaong Decimal(9,2) not null default 0, "
        sql = sql & vbCrLf & " QuotaTerzi Decimal(9,2) not null default 0, "
        sql = sql & vbCrLf & " QuotaVal Decimal(9,2) not null default 0,"
        sql = sql & vbCrLf & " IdProgetto Int Null,"
        sql = sql & vbCrLf & " FondiInviati Decimal(18,2) not null default 0,"
        sql = sql & vbCrLf & " FondiRicevuti Decimal(18,2) not null default 0,"
        sql = sql & vbCrLf & " Introiti Decimal(18,2) not null default 0,"
        sql = sql & vbCrLf & " PagatoLoco Decimal(18,2) not null default 0,"
        sql = sql & vbCrLf & " SpesoLoco Decimal(18,2) not null default 0,"
        sql = sql & vbCrLf & " ApportoOng Decimal(18,2) not null default 0,"
        sql = sql & vbCrLf & " ApportoTerzi Decimal(18,2) not null default 0,"
        sql = sql & vbCrLf & " FondoApportoONG Decimal(18,2) not null default 0,"
        sql = sql & vbCrLf & " FondoApportoTerzi Decimal(18,2) not null default 0,"
        sql = sql & vbCrLf & " DebitiSad Decimal(18,2) not null default 0)"


        cn_temp.Execute(sql)

        sql = " delete from [EstrazioneSpesoEBudgetTotaleAnno]  "
        cn_temp.Execute(sql)


        ' A reduced layout with Anno but without ImponibileForfait or any fund, income or local
        ' spending column.
        sql = " CREATE Table [EstrazioneAnalisiProgetti] ( "
        sql = sql & vbCrLf & " IdAutonumber int not null Identity(1,1), "
        sql = sql & vbCrLf & " Anno int null, "
        sql = sql & vbCrLf & " IdStato int not null default 1, "
        sql = sql & vbCrLf & " TitoloBreve nvarchar(50) null, "
        sql = sql & vbCrLf & " Budget Decimal(18,2) not null default 0, "
        sql = sql & vbCrLf & " IdDateStart smalldatetime  Null, "
        sql = sql & vbCrLf & " IdDateEnd smalldatetime  Null, "
        sql = sql & vbCrLf & " IdDateProroga smalldatetime  Null, "
        sql = sql & vbCrLf & " BudgetRealizzato Decimal(18,2) not null default 0, "
        sql = sql & vbCrLf & " percForfait  Decimal(9,2) not null default 0, "
        sql = sql & vbCrLf & " quotaong Decimal(9,2) not null default 0, "
        sql = sql & vbCrLf & " QuotaTerzi Decimal(9,2) not null default 0, "
        sql = sql & vbCrLf & " QuotaVal Decimal(9,2) not null default 0,"
        sql = sql & vbCrLf & " IdProgetto Int Null )"

        cn_temp.Execute(sql)
        ' Empties the table whether it was just created or already held rows from an earlier run.
        sql = "delete from EstrazioneAnalisiProgetti"
        cn_temp.Execute(sql)

    End Sub

    ''' <summary>
    ''' Recreates AnalisiProgettiEuro on the main connection cn rather than cn_temp. The table is
    ''' dropped first, so rows from any earlier call are lost.
    ''' </summary>
    Public Sub CreaTabelleAnalisiProgettiEuro(Optional ByRef Anno As Integer = 0)

        ' The handler only does Resume Next, so a DROP that fails because the table is missing, or
        ' any other failure, is passed over without a message.
        On Error GoTo Err_Renamed

        sql = " DROP Table [AnalisiProgettiEuro]  "
        cn.Execute(sql)

        ' Unlike the cn_temp tables, every column here is nullable with no default. A column never
        ' written stays NULL, and SQL arithmetic involving it yields NULL rather than a number.
        sql = " CREATE Table [AnalisiProgettiEuro] ( "
        sql = sql & vbCrLf & " Id int not null Identity(1,1)"
        sql = sql & vbCrLf & " ,IdProgetto Int Null"
        sql = sql & vbCrLf & " ,Budget Decimal(18,2) NULL"
        sql = sql & vbCrLf & " ,BudgetRevision Decimal(18,2) NULL"
        sql = sql & vbCrLf & " ,BudgetRevised Decimal(18,2) NULL"
        ' Decimal(12,6) keeps six decimals and at most six integer digits, so a rate such as
        ' 1.234567 is stored exactly.
        sql = sql & vbCrLf & " ,TassoBudget Decimal(12,6) NULL"
        sql = sql & vbCrLf & " ,BudgetEuro Decimal(18,2) NULL"
        sql = sql & vbCrLf & " ,BudgetRevisionEuro Decimal(18,2) NULL"
        sql = sql & vbCrLf & " ,BudgetRevisedEuro Decimal(18,2) NULL"
        sql = sql & vbCrLf & " ,SpesoPrec Decimal(18,2) NULL"
        sql = sql & vbCrLf & " ,Speso Decimal(18,2) NULL"
        sql = sql & vbCrLf & " ,SpesoEl Decimal(18,2) NULL"
        sql = sql & vbCrLf & " ,SpesoItalia Decimal(18,2) NULL"
        sql = sql & vbCrLf & " ,SpesoLoco Decimal(18,2) NULL"
        sql = sql & vbCrLf & " ,ImponibileForfait Decimal(18,2) NULL"
        sql = sql & vbCrLf & " ,PForfait Decimal(9,2) NULL"
        sql = sql & vbCrLf & " ,SpesoForfait Decimal(18,2) NULL"
        sql = sql & vbCrLf & " ,SpesoOther Decimal(18,2) NULL"
        sql = sql & vbCrLf & " ,PQuotaVal Decimal(9,2) NULL"
        sql = sql & vbCrLf & " ,QuotaVal Decimal(9,2) NULL"
        ' The Q/PQ columns are Decimal(9,2), so anything above 9999999.99
        ' cannot be stored in them. The other amount columns are Decimal(18,2).
        sql = sql & vbCrLf & " ,SpesoVal Decimal(18,2) NULL"
        sql = sql & vbCrLf & " ,PQuotaTerzi Decimal(9,2) NULL"
        sql = sql & vbCrLf & " ,QuotaTerzi Decimal(9,2) NULL"
        sql = sql & vbCrLf & " ,SpesoTerzi Decimal(18,2) NULL"
        sql = sql & vbCrLf & " ,PQuotaong Decimal(9,2) NULL"
        sql = sql & vbCrLf & " ,QuotaOng Decimal(18,2) NULL"
        sql = sql & vbCrLf & " ,OngLocoCash Decimal(18,2) NULL"
        sql = sql & vbCrLf & " ,ExpendituresFromGrants Decimal(18,2) NULL"
        sql = sql & vbCrLf & " ,FondoApportoONG Decimal(18,2) NULL"
        sql = sql & vbCrLf & " ,FondoApportoVal Decimal(18,2) NULL"
        sql = sql & vbCrLf & " ,SpesoCash Decimal(18,2) NULL"
        sql = sql & vbCrLf & " ,SpesoDeb Decimal(18,2) NULL"
        sql = sql & vbCrLf & " ,Introiti Decimal(18,2) NULL"
        sql = sql & vbCrLf & " ,IntroitiLoco Decimal(18,2) NULL"
        sql = sql & vbCrLf & " ,Sent Decimal(18,2) NULL"
        sql = sql & vbCrLf & " ,Ricevuto Decimal(18,2) NULL"
        sql = sql & vbCrLf & " ,SaldoRicevuti Decimal(18,2) NULL"
        sql = sql & vbCrLf & " ,RimbAOng Decimal(18,2) NULL"
        sql = sql & vbCrLf & " ,RimbRicevuti Decimal(18,2) NULL"
        sql = sql & vbCrLf & " ,LoanRec Decimal(18,2) NULL"
        sql = sql & vbCrLf & " ,LoanSent Decimal(18,2) NULL"
        sql = sql & vbCrLf & " ,AtDisposal Decimal(18,2) NULL"
        sql = sql & vbCrLf & " ,RecuperoStruttura Decimal(18,2) NULL"
        sql = sql & vbCrLf & " ,PayableToDonor Decimal(18,2) NULL"
        sql = sql & vbCrLf & " ,ReceivableFromDonor Decimal(18,2) NULL"
        sql = sql & vbCrLf & " ,AdvancedByNgo Decimal(18,2) NULL"
        sql = sql & vbCrLf & " ,Ripartito Decimal(18,2) NULL"
        sql = sql & vbCrLf & " ,RipartitoLoco Decimal(18,2) NULL"
        sql = sql & vbCrLf & " ,AltriDebitiLoco Decimal(18,2) NULL"
        sql = sql & vbCrLf & " ,ExpLoco Decimal(18,2) NULL"
        sql = sql & vbCrLf & " ,SaldoDisponibileLoco Decimal(18,2) NULL"
        sql = sql & vbCrLf & " ,SaldoCash Decimal(18,2) NULL"
        sql = sql & vbCrLf & " ,SaldoBank Decimal(18,2) NULL"
        sql = sql & vbCrLf & " ,SaldoCrediti Decimal(18,2) NULL"
        sql = sql & vbCrLf & " ,SaldoAltriAttitvo Decimal(18,2) NULL"
        sql = sql & vbCrLf & " ,SaldoDebitiFornitori Decimal(18,2) NULL"
        sql = sql & vbCrLf & " ,SaldoAltriDebiti Decimal(18,2) NULL"
        sql = sql & vbCrLf & " ,SaldoDisponibile Decimal(18,2) NULL"
        sql = sql & vbCrLf & " ,BankLoco Decimal(18,2) NULL"
        sql = sql & vbCrLf & " ,SafeLoco Decimal(18,2) NULL"
        sql = sql & vbCrLf & " ,FornitoriLoco Decimal(18,2) NULL"
        sql = sql & vbCrLf & " ,ForLocoDaHQ Decimal(18,2) NULL"
        sql = sql & vbCrLf & " ,SpesoLocoCash Decimal(18,2) NULL"
        sql = sql & vbCrLf & " ,SpesoLocoDeb Decimal(18,2) NULL"
        sql = sql & vbCrLf & " ,SpesoLocoOther Decimal(18,2) NULL"
        sql = sql & vbCrLf & " ,DebitiSad Decimal(18,2) NULL)"
        ' Runs the CREATE on cn. Whether it succeeds or fails, the method continues to Exit Sub.
        cn.Execute(sql)

        Exit Sub


Err_Renamed:
        Resume Next
    End Sub


End Module
