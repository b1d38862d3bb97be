' Builds SQL text for ledger reports and reads single values from project and accounting tables.
' The Stringa functions each return a FROM and WHERE fragment over the table named by
' NomeContabilità, aliased VV, which a caller completes with its own select list. Several of them
' refer to an outer alias M, so they only work nested in a query that defines M. Most keep VV rows
' whose transaction, identified by the pair NumeroTransazione and IdSede, has a qualifying line
' and has no line on the accounts given by Id_contoApertura, Id_contoChiusuraP and
' Id_contoChiusuraE. The F_ functions share the recordset rc, the connection cn and the text
' variable Ssql: each builds a query, opens rc, reads at most the first row and closes rc. So rc
' must be closed on entry, and a caller must not be iterating rc when it calls one.
Partial Module StampaRicevuta

    ''' <summary>
    ''' Returns the fragment with no correlation to an outer query. It keeps a VV row when some line
    ''' of the same transaction joins gruppicoge and meets the StringaFinCashLoco condition, and no
    ''' line of that transaction is on an excluded account. Each opening parenthesis here is closed
    ''' by a later line, so adding or dropping a single line breaks the SQL.
    ''' </summary>
    Public Function StringaLocoTutti() As String
        ' When IsNt reports NomeContabilità, the shared variable itself is set to Partitadoppia,
        ' so the default stays in effect for every later caller, not only for this fragment.
        If IsNt(NomeContabilità) Then NomeContabilità = "Partitadoppia"
        Dim StringaLoco As String = " FROM "
        StringaLoco = StringaLoco & " " & NomeContabilità & " as VV"

        StringaLoco = StringaLoco & vbCrLf & " where "
        StringaLoco = StringaLoco & vbCrLf & " EXISTS"
        StringaLoco = StringaLoco & vbCrLf & " ("
        StringaLoco = StringaLoco & vbCrLf & " ("
        ' Inside EXISTS the select list is irrelevant; only whether a row is found matters. The
        ' inner join drops lines whose idgruppo has no gruppicoge row.
        StringaLoco = StringaLoco & "SELECT  VVLoco.idgruppo FROM  " & NomeContabilità & " AS VVLoco "
        StringaLoco = StringaLoco & vbCrLf & " INNER JOIN gruppicoge ON gruppicoge.IDGruppo =VVLoco.idgruppo"
        StringaLoco = StringaLoco & vbCrLf & " where "
        ' The text from StringaFinCashLoco is inserted here without the parentheses the sibling
        ' builders put around it, so an OR inside it would combine with the following AND by SQL
        ' precedence.
        StringaLoco = StringaLoco & StringaFinCashLoco()
        StringaLoco = StringaLoco & vbCrLf & " and  "
        StringaLoco = StringaLoco & vbCrLf & " ("
        ' Both columns must match, because a transaction is keyed here by number and site together
        ' rather than by number alone.
        StringaLoco = StringaLoco & vbCrLf & " VV.NumeroTransazione = VVLoco.NumeroTransazione"
        StringaLoco = StringaLoco & vbCrLf & " AND VV.IdSede = VVLoco.IdSede "
        StringaLoco = StringaLoco & vbCrLf & ")"
        StringaLoco = StringaLoco & vbCrLf & " )"
        StringaLoco = StringaLoco & vbCrLf & " )"
        ' This NOT EXISTS drops every line of a transaction that contains any line on the three
        ' accounts below. Such transactions contribute no rows at all, not just their lines on
        ' those accounts.
        StringaLoco = StringaLoco & vbCrLf & " and (NOT EXISTS"
        StringaLoco = StringaLoco & " (SELECT  idconto FROM  " & NomeContabilità & " AS LB "
        StringaLoco = StringaLoco & vbCrLf & "  WHERE"
        StringaLoco = StringaLoco & vbCrLf & " LB.NumeroTransazione = VV.NumeroTransazione"
        StringaLoco = StringaLoco & vbCrLf & " and LB.idsede = VV.idsede"
        StringaLoco = StringaLoco & vbCrLf & " and ("
        ' The account ids are concatenated as literal numbers. Each function is called while the
        ' fragment is built, so the SQL uses the ids current at that moment.
        StringaLoco = StringaLoco & " lb.idconto = " & Id_contoApertura()
        StringaLoco = StringaLoco & vbCrLf & " or"
        StringaLoco = StringaLoco & " lb.idconto = " & Id_contoChiusuraP()
        StringaLoco = StringaLoco & vbCrLf & " or"
        StringaLoco = StringaLoco & " lb.idconto = " & Id_contoChiusuraE()
        StringaLoco = StringaLoco & vbCrLf & " )))  "
        Return StringaLoco
    End Function
    ''' <summary>
    ''' Filters the same way as StringaLocoTutti, but VV is inner joined to contatti. VV rows with
    ''' no matching contact are dropped, and contatti columns become available to the caller's
    ''' select list.
    ''' </summary>
    Public Function StringaFornitoriLocoTutti() As String
        If IsNt(NomeContabilità) Then NomeContabilità = "Partitadoppia"
        Dim StringaLoco As String = " FROM "
        StringaLoco = StringaLoco & " " & NomeContabilità & " as VV"
        StringaLoco = StringaLoco & vbCrLf & " inner JOIN contatti "
        StringaLoco = StringaLoco & vbCrLf & " ON VV.IDcontatto = contatti.IDcontatto"
        StringaLoco = StringaLoco & vbCrLf & " where "
        StringaLoco = StringaLoco & vbCrLf & " EXISTS"
        StringaLoco = StringaLoco & vbCrLf & " ("
        StringaLoco = StringaLoco & vbCrLf & " ("
        StringaLoco = StringaLoco & "SELECT  VVLoco.idgruppo FROM  " & NomeContabilità & " AS VVLoco "
        StringaLoco = StringaLoco & vbCrLf & " INNER JOIN gruppicoge ON gruppicoge.IDGruppo= VVLoco.idgruppo"
        StringaLoco = StringaLoco & vbCrLf & " where "
        StringaLoco = StringaLoco & vbCrLf & " ("
        ' Here the StringaFinCashLoco condition is parenthesized, which keeps it separate from the
        ' transaction match that follows.
        StringaLoco = StringaLoco & StringaFinCashLoco()
        StringaLoco = StringaLoco & vbCrLf & " )"
        StringaLoco = StringaLoco & vbCrLf & " and  "
        StringaLoco = StringaLoco & vbCrLf & " ("
        StringaLoco = StringaLoco & vbCrLf & " VV.NumeroTransazione = VVLoco.NumeroTransazione"
        StringaLoco = StringaLoco & vbCrLf & " AND VV.IdSede = VVLoco.IdSede "
        StringaLoco = StringaLoco & vbCrLf & ")"
        StringaLoco = StringaLoco & vbCrLf & " )"
        StringaLoco = StringaLoco & vbCrLf & " )"
        StringaLoco = StringaLoco & vbCrLf & " and (NOT EXISTS"
        StringaLoco = StringaLoco & " (SELECT  idconto FROM  " & NomeContabilità & " AS LB "
        StringaLoco = StringaLoco & vbCrLf & "  WHERE"
        StringaLoco = StringaLoco & vbCrLf & " LB.NumeroTransazione = VV.NumeroTransazione"
        StringaLoco = StringaLoco & vbCrLf & " and LB.idsede = VV.idsede"
        StringaLoco = StringaLoco & vbCrLf & " and ("
        StringaLoco = StringaLoco & " lb.idconto = " & Id_contoApertura()
        StringaLoco = StringaLoco & vbCrLf & " or"
        StringaLoco = StringaLoco & " lb.idconto = " & Id_contoChiusuraP()
        StringaLoco = StringaLoco & vbCrLf & " or"
        StringaLoco = StringaLoco & " lb.idconto = " & Id_contoChiusuraE()
        StringaLoco = StringaLoco & vbCrLf & " )))  "
        Return StringaLoco
    End Function
    ''' <summary>
    ''' Keeps a VV row when its transaction has a line on one transitory account and no line on an
    ''' excluded account. Unlike the other builders, it uses neither gruppicoge nor
    ''' StringaFinCashLoco.
    ''' </summary>
    Public Function StringaRipartizioni() As String
        If IsNt(NomeContabilità) Then NomeContabilità = "Partitadoppia"
        Dim StringaLocoCa_Sede As String = " FROM "
        StringaLocoCa_Sede = StringaLocoCa_Sede & " " & NomeContabilità & " as VV"
        StringaLocoCa_Sede = StringaLocoCa_Sede & vbCrLf & " where "
        StringaLocoCa_Sede = StringaLocoCa_Sede & vbCrLf & " EXISTS"
        StringaLocoCa_Sede = StringaLocoCa_Sede & vbCrLf & " ("
        StringaLocoCa_Sede = StringaLocoCa_Sede & "SELECT  idconto FROM  " & NomeContabilità & " AS VVSede "
        StringaLocoCa_Sede = StringaLocoCa_Sede & vbCrLf & " where "
        ' F_UsaCaEconomico picks which account id the EXISTS looks for: F_IdContoTransitorioE when
        ' it returns True, F_IdContoTransitorio otherwise. The choice is fixed into the text when
        ' the fragment is built.
        If F_UsaCaEconomico() Then
            StringaLocoCa_Sede = StringaLocoCa_Sede & "(VVSede.idconto=" & F_IdContoTransitorioE()
        Else
            StringaLocoCa_Sede = StringaLocoCa_Sede & "(VVSede.idconto=" & F_IdContoTransitorio()
        End If
        ' This parenthesis closes the one opened with the account comparison in either branch
        ' above.
        StringaLocoCa_Sede = StringaLocoCa_Sede & vbCrLf & ")"
        StringaLocoCa_Sede = StringaLocoCa_Sede & vbCrLf & " and  "
        StringaLocoCa_Sede = StringaLocoCa_Sede & vbCrLf & " ("
        StringaLocoCa_Sede = StringaLocoCa_Sede & vbCrLf & " VV.NumeroTransazione = VVSede.NumeroTransazione"
        StringaLocoCa_Sede = StringaLocoCa_Sede & vbCrLf & " AND VV.IdSede = VVSede.IdSede "
        StringaLocoCa_Sede = StringaLocoCa_Sede & vbCrLf & " )"
        StringaLocoCa_Sede = StringaLocoCa_Sede & vbCrLf & " )"
        StringaLocoCa_Sede = StringaLocoCa_Sede & vbCrLf & " and (NOT EXISTS"
        StringaLocoCa_Sede = StringaLocoCa_Sede & "       (SELECT  idconto FROM  " & NomeContabilità & " AS LB "
        StringaLocoCa_Sede = StringaLocoCa_Sede & vbCrLf & "        WHERE"
        StringaLocoCa_Sede = StringaLocoCa_Sede & vbCrLf & "       LB.NumeroTransazione = VV.NumeroTransazione"
        StringaLocoCa_Sede = StringaLocoCa_Sede & vbCrLf & "       and LB.idsede = VV.idsede"
        StringaLocoCa_Sede = StringaLocoCa_Sede & vbCrLf & "       and ("
        StringaLocoCa_Sede = StringaLocoCa_Sede & "               lb.idconto = " & Id_contoApertura()
        StringaLocoCa_Sede = StringaLocoCa_Sede & vbCrLf & "               or"
        StringaLocoCa_Sede = StringaLocoCa_Sede & "               lb.idconto = " & Id_contoChiusuraP()
        StringaLocoCa_Sede = StringaLocoCa_Sede & vbCrLf & "               or"
        StringaLocoCa_Sede = StringaLocoCa_Sede & "               lb.idconto = " & Id_contoChiusuraE()
        StringaLocoCa_Sede = StringaLocoCa_Sede & vbCrLf & "       )))  "
        Return StringaLocoCa_Sede
    End Function
    ''' <summary>
    ''' Keeps VV rows whose contact has idstato above 1 and whose transaction has a line on an
    ''' account matching one of the group and mastro pairs below. It has no exclusion of the three
    ''' accounts the other builders test, so those transactions are kept whenever they otherwise
    ''' qualify.
    ''' </summary>
    Public Function StringaSedeTutti() As String
        If IsNt(NomeContabilità) Then NomeContabilità = "Partitadoppia"
        Dim Stringa As String = " FROM "
        Stringa = Stringa & " " & NomeContabilità & " as VV"
        ' The inner join drops VV rows without a contact. The idstato test applies to the VV row's
        ' own contact, not to the contact on the qualifying line.
        Stringa = Stringa & vbCrLf & " inner join contatti on contatti.idcontatto=VV.idcontatto"
        Stringa = Stringa & vbCrLf & " where "
        Stringa = Stringa & vbCrLf & " contatti.idstato > 1  "
        Stringa = Stringa & vbCrLf & " and  "
        Stringa = Stringa & vbCrLf & " EXISTS"
        Stringa = Stringa & vbCrLf & " ("
        Stringa = Stringa & vbCrLf & " ("
        ' EXISTS only checks whether VVSede yields a row; idgruppi in the select list is not used.
        Stringa = Stringa & "SELECT  idgruppi FROM  " & NomeContabilità & " AS VVSede "
        Stringa = Stringa & vbCrLf & "INNER JOIN CONTI CC on cc.idconto=VVsede.idconto "
        Stringa = Stringa & vbCrLf & " where "
        Stringa = Stringa & vbCrLf & "(    "
        ' LIKE with % matches any run of characters, so C.IV.2.1 and C.IV.10.1 pass the first test
        ' while C.IV.2.2 does not. The second test needs the exact group code. N marks both
        ' literals as Unicode.
        Stringa = Stringa & vbCrLf & "((IdGruppi like N'C.IV.%.1') AND (IDMastro = 3)) OR"
        Stringa = Stringa & vbCrLf & " ((IdGruppi = N'D.03.II') AND (IDMastro = 2))"
        Stringa = Stringa & vbCrLf & ")"
        Stringa = Stringa & vbCrLf & " and  "
        Stringa = Stringa & vbCrLf & " ("
        Stringa = Stringa & vbCrLf & " VV.NumeroTransazione = VVSede.NumeroTransazione"
        Stringa = Stringa & vbCrLf & " AND VV.IdSede = VVSede.IdSede "
        Stringa = Stringa & vbCrLf & ")"
        Stringa = Stringa & vbCrLf & " )"
        Stringa = Stringa & vbCrLf & " )"
        Return Stringa
    End Function
    ''' <summary>
    ''' This fragment is correlated with the outer row M. Besides the usual transaction filters, it
    ''' keeps only VV rows from the same calendar year, project and currency as M, so it must sit
    ''' inside a query that defines alias M.
    ''' </summary>
    Public Function StringaLocoTuttiValuta() As String
        If IsNt(NomeContabilità) Then NomeContabilità = "Partitadoppia"
        Dim StringaLoco As String = " FROM "
        StringaLoco = StringaLoco & " " & NomeContabilità & " as VV"
        StringaLoco = StringaLoco & vbCrLf & " where "
        ' year() compares calendar years only. A line dated in January matches an M row dated in
        ' December of the same year, while two dates one day apart across a year boundary do not.
        StringaLoco = StringaLoco & vbCrLf & " year(VV.DataTransazione)= year(m.datatransazione)"
        StringaLoco = StringaLoco & vbCrLf & " AND "
        StringaLoco = StringaLoco & vbCrLf & "("
        StringaLoco = StringaLoco & vbCrLf & " VV.IdProgetto=M.idprogetto"
        StringaLoco = StringaLoco & vbCrLf & ") "
        StringaLoco = StringaLoco & vbCrLf & " AND "
        StringaLoco = StringaLoco & vbCrLf & "("
        StringaLoco = StringaLoco & vbCrLf & " VV.idValuta=M.idValuta"
        StringaLoco = StringaLoco & vbCrLf & ") "

        StringaLoco = StringaLoco & vbCrLf & "and "
        StringaLoco = StringaLoco & vbCrLf & "EXISTS"
        StringaLoco = StringaLoco & vbCrLf & " ("
        StringaLoco = StringaLoco & vbCrLf & " ("
        ' The left join keeps lines with no contact, so it never removes candidates by itself; it
        ' only makes contatti columns available to the inserted condition. The inner join to
        ' gruppicoge does drop lines with no group.
        StringaLoco = StringaLoco & "SELECT  * FROM  " & NomeContabilità & " AS VVLoco "
        StringaLoco = StringaLoco & vbCrLf & " left JOIN contatti  ON VVLoco.IDcontatto = contatti.IDcontatto"
        StringaLoco = StringaLoco & vbCrLf & " INNER JOIN gruppicoge ON gruppicoge.IDGruppo= VVLoco.idgruppo"
        StringaLoco = StringaLoco & vbCrLf & " where "
        StringaLoco = StringaLoco & vbCrLf & "("
        StringaLoco = StringaLoco & StringaFinCashLoco()
        StringaLoco = StringaLoco & vbCrLf & ")"
        StringaLoco = StringaLoco & vbCrLf & " and  "
        StringaLoco = StringaLoco & vbCrLf & " ("
        StringaLoco = StringaLoco & vbCrLf & " VV.NumeroTransazione = VVLoco.NumeroTransazione"
        StringaLoco = StringaLoco & vbCrLf & " AND VV.IdSede = VVLoco.IdSede "
        StringaLoco = StringaLoco & vbCrLf & ")"
        StringaLoco = StringaLoco & vbCrLf & " )"
        StringaLoco = StringaLoco & vbCrLf & " )"
        StringaLoco = StringaLoco & vbCrLf & " and (NOT EXISTS"
        StringaLoco = StringaLoco & " (SELECT  * FROM  " & NomeContabilità & " AS LB "
        StringaLoco = StringaLoco & vbCrLf & "  WHERE"
        StringaLoco = StringaLoco & vbCrLf & " LB.NumeroTransazione = VV.NumeroTransazione"
        StringaLoco = StringaLoco & vbCrLf & " and LB.idsede = VV.idsede"
        StringaLoco = StringaLoco & vbCrLf & " and ("
        StringaLoco = StringaLoco & " lb.idconto = " & Id_contoApertura()
        StringaLoco = StringaLoco & vbCrLf & " or"
        StringaLoco = StringaLoco & " lb.idconto = " & Id_contoChiusuraP()
        StringaLoco = StringaLoco & vbCrLf & " or"
        StringaLoco = StringaLoco & " lb.idconto = " & Id_contoChiusuraE()
        StringaLoco = StringaLoco & vbCrLf & " )))  "
        Return StringaLoco
    End Function
    ''' <summary>
    ''' Works like StringaLocoTuttiValuta but is correlated with M on project only, so it spans
    ''' every year and currency of that project.
    ''' </summary>
    Public Function StringaLocoTuttiTotale() As String
        If IsNt(NomeContabilità) Then NomeContabilità = "Partitadoppia"
        Dim StringaLoco As String = " FROM "
        StringaLoco = StringaLoco & " " & NomeContabilità & " as VV"
        StringaLoco = StringaLoco & vbCrLf & " where "
        StringaLoco = StringaLoco & vbCrLf & "("
        StringaLoco = StringaLoco & vbCrLf & " VV.IdProgetto=M.idprogetto"
        StringaLoco = StringaLoco & vbCrLf & ") "
        StringaLoco = StringaLoco & vbCrLf & "and "
        StringaLoco = StringaLoco & vbCrLf & "EXISTS"
        StringaLoco = StringaLoco & vbCrLf & " ("
        StringaLoco = StringaLoco & vbCrLf & " ("
        StringaLoco = StringaLoco & "SELECT  * FROM  " & NomeContabilità & " AS VVLoco "
        StringaLoco = StringaLoco & vbCrLf & " left JOIN contatti  ON VVLoco.IDcontatto = contatti.IDcontatto"
        StringaLoco = StringaLoco & vbCrLf & " INNER JOIN gruppicoge ON gruppicoge.IDGruppo= VVLoco.idgruppo"
        StringaLoco = StringaLoco & vbCrLf & " where "
        StringaLoco = StringaLoco & vbCrLf & "("
        StringaLoco = StringaLoco & StringaFinCashLoco()
        StringaLoco = StringaLoco & vbCrLf & ")"
        StringaLoco = StringaLoco & vbCrLf & " and  "
        StringaLoco = StringaLoco & vbCrLf & " ("
        StringaLoco = StringaLoco & vbCrLf & " VV.NumeroTransazione = VVLoco.NumeroTransazione"
        StringaLoco = StringaLoco & vbCrLf & " AND VV.IdSede = VVLoco.IdSede "
        StringaLoco = StringaLoco & vbCrLf & ")"
        StringaLoco = StringaLoco & vbCrLf & " )"
        StringaLoco = StringaLoco & vbCrLf & " )"
        StringaLoco = StringaLoco & vbCrLf & " and (NOT EXISTS"
        StringaLoco = StringaLoco & " (SELECT  * FROM  " & NomeContabilità & " AS LB "
        StringaLoco = StringaLoco & vbCrLf & "  WHERE"
        StringaLoco = StringaLoco & vbCrLf & " LB.NumeroTransazione = VV.NumeroTransazione"
        StringaLoco = StringaLoco & vbCrLf & " and LB.idsede = VV.idsede"
        StringaLoco = StringaLoco & vbCrLf & " and ("
        StringaLoco = StringaLoco & " lb.idconto = " & Id_contoApertura()
        StringaLoco = StringaLoco & vbCrLf & " or"
        StringaLoco = StringaLoco & " lb.idconto = " & Id_contoChiusuraP()
        StringaLoco = StringaLoco & vbCrLf & " or"
        StringaLoco = StringaLoco & " lb.idconto = " & Id_contoChiusuraE()
        StringaLoco = StringaLoco & vbCrLf & " )))  "
        Return StringaLoco
    End Function
    ''' <summary>
    ''' Produces the same text as StringaLocoTuttiTotale: only the project is correlated with M, and
    ''' no currency condition is added.
    ''' </summary>
    Public Function StringaLocoTuttiTotaleValuta() As String
        If IsNt(NomeContabilità) Then NomeContabilità = "Partitadoppia"
        Dim StringaLoco As String = " FROM "
        StringaLoco = StringaLoco & " " & NomeContabilità & " as VV"
        StringaLoco = StringaLoco & vbCrLf & " where "
        StringaLoco = StringaLoco & vbCrLf & "("
        StringaLoco = StringaLoco & vbCrLf & " VV.IdProgetto=M.idprogetto"
        StringaLoco = StringaLoco & vbCrLf & ") "
        StringaLoco = StringaLoco & vbCrLf & "and "
        StringaLoco = StringaLoco & vbCrLf & "EXISTS"
        StringaLoco = StringaLoco & vbCrLf & " ("
        StringaLoco = StringaLoco & vbCrLf & " ("
        StringaLoco = StringaLoco & "SELECT  * FROM  " & NomeContabilità & " AS VVLoco "
        StringaLoco = StringaLoco & vbCrLf & " left JOIN contatti  ON VVLoco.IDcontatto = contatti.IDcontatto"
        StringaLoco = StringaLoco & vbCrLf & " INNER JOIN gruppicoge ON gruppicoge.IDGruppo= VVLoco.idgruppo"
        StringaLoco = StringaLoco & vbCrLf & " where "
        StringaLoco = StringaLoco & vbCrLf & "("
        StringaLoco = StringaLoco & StringaFinCashLoco()
        StringaLoco = StringaLoco & vbCrLf & ")"
        StringaLoco = StringaLoco & vbCrLf & " and  "
        StringaLoco = StringaLoco & vbCrLf & " ("
        StringaLoco = StringaLoco & vbCrLf & " VV.NumeroTransazione = VVLoco.NumeroTransazione"
        StringaLoco = StringaLoco & vbCrLf & " AND VV.IdSede = VVLoco.IdSede "
        StringaLoco = StringaLoco & vbCrLf & ")"
        StringaLoco = StringaLoco & vbCrLf & " )"
        StringaLoco = StringaLoco & vbCrLf & " )"
        StringaLoco = StringaLoco & vbCrLf & " and (NOT EXISTS"
        StringaLoco = StringaLoco & " (SELECT  * FROM  " & NomeContabilità & " AS LB "
        StringaLoco = StringaLoco & vbCrLf & "  WHERE"
        StringaLoco = StringaLoco & vbCrLf & " LB.NumeroTransazione = VV.NumeroTransazione"
        StringaLoco = StringaLoco & vbCrLf & " and LB.idsede = VV.idsede"
        StringaLoco = StringaLoco & vbCrLf & " and ("
        StringaLoco = StringaLoco & " lb.idconto = " & Id_contoApertura()
        StringaLoco = StringaLoco & vbCrLf & " or"
        StringaLoco = StringaLoco & " lb.idconto = " & Id_contoChiusuraP()
        StringaLoco = StringaLoco & vbCrLf & " or"
        StringaLoco = StringaLoco & " lb.idconto = " & Id_contoChiusuraE()
        StringaLoco = StringaLoco & vbCrLf & " )))  "
        Return StringaLoco
    End Function

    ''' <summary>
    ''' Looks up the project with the given id in progetti and returns its titolobreve. It returns
    ''' an empty string when IsNt reports the id or no row matches. The id is passed ByRef but never
    ''' changed.
    ''' </summary>
    Public Function F_TitoloBreve(ByRef C_Progetto As Double) As String
        F_TitoloBreve = ""
        If IsNt(C_Progetto) Then Exit Function
        With rc
            Ssql = "SELECT "
            Ssql = Ssql & vbCrLf & " * from progetti "
            Ssql = Ssql & vbCrLf & " where "
            Ssql = Ssql & " id = " & C_Progetto
            ' Opening rc raises an error if rc is already open. A failure here is not handled, so
            ' it propagates to the caller.
            .Open(Ssql, cn, ADODB.CursorTypeEnum.adOpenKeyset)
            If Not .EOF Then F_TitoloBreve = .Fields("titolobreve").Value
            .Close()
        End With
    End Function
    ''' <summary>
    ''' Reads IdStato for the given id from progettitermine, not progetti. It returns 0 when IsNt
    ''' reports the id or no row exists.
    ''' </summary>
    Public Function F_IdStato(ByRef C_Progetto As Double) As Integer
        F_IdStato = 0
        If IsNt(C_Progetto) Then Exit Function
        With rc
            Ssql = "SELECT "
            Ssql = Ssql & vbCrLf & " * from progettitermine "
            Ssql = Ssql & vbCrLf & " where "
            Ssql = Ssql & " id = " & C_Progetto
            .Open(Ssql, cn, ADODB.CursorTypeEnum.adOpenKeyset)
            If Not .EOF Then F_IdStato = .Fields("IdStato").Value
            .Close()
        End With
    End Function


    ''' <summary>
    ''' Returns the finanziatore name linked to the project through idfinanziatore. The inner join
    ''' yields no row, and so an empty string, when the project has no matching finanziatore row.
    ''' </summary>
    Public Function F_Donor(ByRef C_Progetto As Double) As String
        F_Donor = ""
        If IsNt(C_Progetto) Then Exit Function
        With rc
            Ssql = "SELECT "
            Ssql = Ssql & vbCrLf & " finanziatore from progetti "
            Ssql = Ssql & vbCrLf & " INNER JOIN finanziatore on progetti.idfinanziatore = finanziatore.idfinanziatore"
            Ssql = Ssql & vbCrLf & " where "
            Ssql = Ssql & " progetti.id = " & C_Progetto
            ' From here on, any error shows its description and Resume Next continues with the
            ' statement after the one that failed. The function still returns whatever F_Donor
            ' holds, which is an empty string unless the name was read.
            On Error GoTo Errore
            .Open(Ssql, cn, ADODB.CursorTypeEnum.adOpenKeyset)
            If Not .EOF Then F_Donor = .Fields("finanziatore").Value
            .Close()
        End With
        Exit Function
Errore:
        MsgBox(Err.Description)
        Resume Next
    End Function

    ''' <summary>
    ''' Returns the IdAreaBil mapped to the project in AreaBilProgetti. The result is 5 when IsNt
    ''' reports the id, when the id is 10000001 and when no mapping row exists, so a caller cannot
    ''' tell these cases apart.
    ''' </summary>
    Public Function F_IdAreaProgetto(ByRef C_Progetto As Double) As Double
        F_IdAreaProgetto = 5
        If IsNt(C_Progetto) Then Exit Function
        ' Id 10000001 is answered without opening rc.
        If C_Progetto = 10000001 Then
            F_IdAreaProgetto = 5
            Exit Function
        End If
        With rc
            .Open("select * from AreaBilProgetti where idprogetto = " & C_Progetto, cn, ADODB.CursorTypeEnum.adOpenKeyset)
            If Not .EOF Then F_IdAreaProgetto = .Fields("IdAreaBil").Value
            .Close()
        End With
    End Function
    ''' <summary>
    ''' Reports whether the project's AreaBilProgetti row has CoFin set. Both 1 and -1 give True, so
    ''' the column may hold either a bit-style 1 or a VB-style -1. Any other value, a missing row,
    ''' id 10000001 or an id reported by IsNt gives False.
    ''' </summary>
    Public Function F_Cofin(ByRef C_Progetto As Double) As Boolean
        F_Cofin = False
        If IsNt(C_Progetto) Then Exit Function
        If C_Progetto = 10000001 Then
            F_Cofin = False
            Exit Function
        End If
        With rc
            .Open("select * from AreaBilProgetti where idprogetto = " & C_Progetto, cn, ADODB.CursorTypeEnum.adOpenKeyset)
            If Not .EOF Then
                If Not .EOF Then
                    If .Fields("CoFin").Value = 1 Then F_Cofin = True
                    If .Fields("CoFin").Value = -1 Then F_Cofin = True

                End If
            End If
            .Close()
        End With
    End Function
    ''' <summary>
    ''' Returns the descrizione of the AreeBilanci row for the area id, for example one returned by
    ''' F_IdAreaProgetto. It returns an empty string when IsNt reports the id or no row matches.
    ''' </summary>
    Public Function F_AreaProgetto(ByRef C_Area As Double) As String
        F_AreaProgetto = ""
        If IsNt(C_Area) Then Exit Function
        With rc
            .Open("Select * from AreeBilanci where IdAreaBil = " & C_Area, cn, ADODB.CursorTypeEnum.adOpenKeyset)
            If Not .EOF Then F_AreaProgetto = .Fields("descrizione").Value
            .Close()
        End With
    End Function
    ''' <summary>
    ''' Reads ImpegnoOneriTotale from EstrazioneBudgetImpegnato followed by NomePc, so the table
    ''' read depends on NomePc and must exist under that name. Only the first row is read. When the
    ''' union condition matches several projects, the value comes from whichever row the database
    ''' returns first, not from a sum.
    ''' </summary>
    Public Function F_Impegnato(ByRef C_Progetto As Double) As Double
        F_Impegnato = 0
        If IsNt(C_Progetto) Then Exit Function
        With rc
            Ssql = "SELECT "
            Ssql = Ssql & " ImpegnoOneriTotale As Totale from EstrazioneBudgetImpegnato" & NomePc
            Ssql = Ssql & vbCrLf & " where "

            ' Stringa_UnioneP refers to an idprogetto column; this replacement fits it to this
            ' table's id column. Replace compares case-sensitively by default, so only the
            ' lowercase form preceded by a space changes: for example, or idprogetto = 7 becomes
            ' or id = 7. The text is appended inside the parentheses after Id = only when S_Unione
            ' is True.
            Dim Stringa_UnioneProgettiB As String = Replace(Stringa_UnioneP, " idprogetto", " id")
            Ssql = Ssql & vbCrLf & " ("
            Ssql = Ssql & " Id = " & C_Progetto
            If S_Unione Then Ssql = Ssql & Stringa_UnioneProgettiB
            Ssql = Ssql & vbCrLf & " )"
            .Open(Ssql, cn, ADODB.CursorTypeEnum.adOpenKeyset)
            If Not .EOF Then F_Impegnato = .Fields("Totale").Value
            .Close()
        End With
    End Function
    ''' <summary>
    ''' Runs the same query as F_Impegnato but returns the BudgetOneriRegistrati column. It has the
    ''' same NomePc table naming, union handling and first-row reading.
    ''' </summary>
    Public Function F_ImpegnatoSpeso(ByRef C_Progetto As Double) As Double
        F_ImpegnatoSpeso = 0
        If IsNt(C_Progetto) Then Exit Function
        With rc
            Ssql = "SELECT "
            Ssql = Ssql & " BudgetOneriRegistrati As Totale from EstrazioneBudgetImpegnato" & NomePc
            Ssql = Ssql & vbCrLf & " where "

            Dim Stringa_UnioneProgettiB As String = Replace(Stringa_UnioneP, " idprogetto", " id")
            Ssql = Ssql & vbCrLf & " ("
            Ssql = Ssql & " Id = " & C_Progetto
            If S_Unione Then Ssql = Ssql & Stringa_UnioneProgettiB
            Ssql = Ssql & vbCrLf & " )"
            .Open(Ssql, cn, ADODB.CursorTypeEnum.adOpenKeyset)
            If Not .EOF Then F_ImpegnatoSpeso = .Fields("Totale").Value
            .Close()
        End With
    End Function
    ''' <summary>
    ''' Sums DareRendiconto minus AvereRendiconto over ledger lines whose accounts have idmastro 4
    ''' and are mapped to the given area by AreaBilOng. The sum can be limited to one year, and it
    ''' leaves out transactions that touch an excluded account. For example, lines of 100/0, 30/0
    ''' and 0/20 give 110.
    ''' </summary>
    Public Function F_OneriAreaAttività(ByRef Area As Double, Optional ByRef Anno As Integer = 0) As Double
        F_OneriAreaAttività = 0
        If IsNt(Area) Then Exit Function
        If IsNt(NomeContabilità) Then NomeContabilità = "Partitadoppia"
        ' The ledger table is referenced by its own name, not an alias, so the NOT EXISTS below
        ' can correlate on it while its inner copy is named Z.
        Ssql = "select sum (DareRendiconto-AvereRendiconto) as Totale from " & NomeContabilità & ""
        Ssql = Ssql & " inner join conti on " & NomeContabilità & ".idconto = conti.idconto"
        ' If AreaBilOng maps one account to the area more than once, each ledger line on that
        ' account is counted once per mapping row.
        Ssql = Ssql & vbCrLf & " inner join AreaBilOng on AreaBilOng.idconto = conti.idconto"

        Ssql = Ssql & " where AreaBilOng.idareabil =" & Area
        Ssql = Ssql & vbCrLf & " and conti.idmastro = 4 "
        ' The year filter is added only when IsNt does not report Anno, and it tests the ledger
        ' table's datatransazione.
        If Not IsNt(Anno) Then
            Ssql = Ssql & " and year(" & NomeContabilità & ".datatransazione) =  " & Anno
        End If
        Ssql = Ssql & vbCrLf & " and     "
        ' The exclusion matches lines of the same transaction by number and site, as the fragment
        ' builders do, with the three account ids concatenated as literals.
        Ssql = Ssql & vbCrLf & " (NOT EXISTS"
        Ssql = Ssql & vbCrLf & " (SELECT    Z.idconto"
        Ssql = Ssql & " FROM          " & NomeContabilità & " AS Z"
        Ssql = Ssql & " WHERE      (Z.numerotransazione = " & NomeContabilità & ".numerotransazione AND Z.idsede = " & NomeContabilità & ".idsede) AND ("
        Ssql = Ssql & " Z.idconto = " & Id_contoChiusuraE()
        Ssql = Ssql & vbCrLf & " or"
        Ssql = Ssql & " Z.idconto = " & Id_contoChiusuraP()
        Ssql = Ssql & vbCrLf & " or"
        Ssql = Ssql & " Z.idconto = " & Id_contoApertura()
        Ssql = Ssql & vbCrLf & " ))) "

        With rc
            On Error GoTo Errore
            .Open(Ssql, cn, ADODB.CursorTypeEnum.adOpenKeyset)
            ' SUM over no matching rows still returns one row, holding NULL, so EOF is not
            ' reached. The IsNt test on the value keeps the default of 0 in that case.
            If Not .EOF Then
                If Not IsNt(.Fields("Totale").Value) Then F_OneriAreaAttività = .Fields("Totale").Value
            End If
            .Close()
        End With
        Exit Function
' An error shows its message and closes the recordset if it is still open. The function then
' returns the value it holds, which is 0 unless the total was read.
Errore:
        MsgBox(Err.Description)
        If rc.State = ADODB.ObjectStateEnum.adStateOpen Then rc.Close()
        Exit Function
        Resume Next
    End Function
    ''' <summary>
    ''' Computes the same sum as F_OneriAreaAttività, but with no area filter, over accounts with
    ''' idmastro 4 whose idprogetto is strictly above 10000001. A transaction counts only when it
    ''' has no line on an excluded account and has some line on an account whose idgruppi starts
    ''' with A.
    ''' </summary>
    Public Function F_TotaleRecupero(Optional ByRef Anno As Integer = 0) As Double
        F_TotaleRecupero = 0
        If IsNt(NomeContabilità) Then NomeContabilità = "Partitadoppia"
        Ssql = "select sum (DareRendiconto-AvereRendiconto) as Totale from " & NomeContabilità & ""
        Ssql = Ssql & " inner join conti on " & NomeContabilità & ".idconto = conti.idconto"
        Ssql = Ssql & vbCrLf & " where "
        ' The strict comparison leaves out accounts whose idprogetto is exactly 10000001.
        Ssql = Ssql & vbCrLf & " conti.idmastro = 4  and conti.idprogetto > 10000001"
        If Not IsNt(Anno) Then
            Ssql = Ssql & " and year(" & NomeContabilità & ".datatransazione) =  " & Anno
        End If
        Ssql = Ssql & vbCrLf & " and     "
        Ssql = Ssql & vbCrLf & " (NOT EXISTS"
        Ssql = Ssql & vbCrLf & " (SELECT    Z.idconto"
        Ssql = Ssql & " FROM          " & NomeContabilità & " AS Z"
        Ssql = Ssql & " WHERE      (Z.numerotransazione = " & NomeContabilità & ".numerotransazione AND Z.idsede = " & NomeContabilità & ".idsede) AND ("
        Ssql = Ssql & " Z.idconto = " & Id_contoChiusuraE()
        Ssql = Ssql & vbCrLf & " or"
        Ssql = Ssql & " Z.idconto = " & Id_contoChiusuraP()
        Ssql = Ssql & vbCrLf & " or"
        Ssql = Ssql & " Z.idconto = " & Id_contoApertura()
        Ssql = Ssql & vbCrLf & " ))) "

        Ssql = Ssql & vbCrLf & " and     "
        Ssql = Ssql & vbCrLf & " ( EXISTS"
        Ssql = Ssql & vbCrLf & " (SELECT    Zz.idconto"
        ' Inside this subquery, the name conti refers to the join introduced here, not to the
        ' outer query's conti. So conti.idgruppi below tests the account of line Zz.
        Ssql = Ssql & " FROM          " & NomeContabilità & " AS Zz inner join conti on conti.idconto=zz.idconto "
        Ssql = Ssql & " WHERE      (Zz.numerotransazione = " & NomeContabilità & ".numerotransazione AND Zz.idsede = " & NomeContabilità & ".idsede) "
        ' LIKE 'A%' matches any idgruppi whose first character is A, with no further check, so
        ' both A and A.II pass.
        Ssql = Ssql & vbCrLf & "  AND conti.idgruppi like 'A%' )) "

        With rc
            On Error GoTo Errore
            .Open(Ssql, cn, ADODB.CursorTypeEnum.adOpenKeyset)
            If Not .EOF Then
                If Not IsNt(.Fields("Totale").Value) Then F_TotaleRecupero = .Fields("Totale").Value
            End If
            .Close()
        End With
        Exit Function
' This handler works like the one in F_OneriAreaAttività. It shows the message, closes rc if it is
' still open, and returns 0 unless the total was read.
Errore:
        MsgBox(Err.Description)
        If rc.State = ADODB.ObjectStateEnum.adStateOpen Then rc.Close()
        Exit Function
        Resume Next
    End Function

End Module
