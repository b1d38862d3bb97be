''' <summary>
''' Builds SQL WHERE fragments that each match the accounts of one chart-of-accounts group, and
''' keeps the description rows for those group codes up to date. Every F_ function queries the conti
''' table through the shared connection cn for one idgruppi pattern and idmastro value, then joins
''' the matching idconto values into an OR chain prefixed with the alias the caller passes in.
''' AggiornaCee writes the gruppicogericlcee rows for the same A.1.x, B.IV.x and B.01 codes. It
''' inserts any that are missing, except A.1.1, which is only renamed when it already exists. The F_
''' functions only read; AggiornaCee is the only member that writes.
''' </summary>
Module Funzioni_StringheConti
    ' Stringhe per controllo hiden conti  progetti

    ' Funzione che restituisce la stringa delle clausole per controllare da quali  conti vedere i totali da hiden
    Function F_ContiProventi(ByRef cc As String) As String


        ' Assigning to the function name builds the return value in place; starting from an empty
        ' string lets the loop simply append one clause per account.
        F_ContiProventi = ""
        Dim rs As New ADODB.Recordset

        ' The pattern 'A%' matches every group code starting with A, so it covers the whole A.1.x
        ' family that the following functions query one code at a time, limited to idmastro 1. The
        ' id returned by F_IdContoTransitorioE is placed in the SQL unquoted and excluded, so that
        ' account never appears in this chain.
        rs.Open("SELECT  * From conti where idgruppi like 'A%' and idmastro = 1 and not conti.idconto = " & F_IdContoTransitorioE(), cn, ADODB.CursorTypeEnum.adOpenKeyset, ADODB.LockTypeEnum.adLockPessimistic)
        ' Each matching row adds exactly one clause. The query has no ORDER BY, so the clauses
        ' follow the provider's row order; this has no effect on the meaning of the OR chain.
        Do While Not rs.EOF
            ' Example: with cc = "m" and rows 5 and 7 the loop builds " m.idconto =  5 or
            ' m.idconto =  7 or ". The clauses are not wrapped in parentheses, so a caller
            ' combining the result with AND has to add them itself, or AND will bind only to the
            ' last clause.
            F_ContiProventi = F_ContiProventi & " " & cc & ".idconto =  " & rs.Fields("idconto").Value & " or "
            rs.MoveNext()
        Loop
        ' The recordset is closed before the trim because every value has already been copied into
        ' the string.
        rs.Close()
        ' Removing three characters takes "or " off the trailing " or ", leaving " m.idconto =  5
        ' or  m.idconto =  7 " with a trailing space. If no row matched, Len is 0 and Left
        ' receives -3, which raises an ArgumentException, so the group must contain at least one
        ' account.
        F_ContiProventi = Left(F_ContiProventi, Len(F_ContiProventi) - 3)


    End Function
    ' Funzione che restituisce la stringa delle clausole per controllare da quali  conti vedere i totali da hiden
    Function F_ContiProventiPrivati(ByRef cc As String) As String


        F_ContiProventiPrivati = ""
        Dim rs As New ADODB.Recordset

        ' 'A.1.2' has no wildcard, so LIKE works as an exact match on that code. Unlike
        ' F_ContiProventi, this query does not exclude the transit account id, and an empty group
        ' makes the final Left call fail in the same way.
        rs.Open("SELECT  * From conti where idgruppi like 'A.1.2' and idmastro = 1 ", cn, ADODB.CursorTypeEnum.adOpenKeyset, ADODB.LockTypeEnum.adLockPessimistic)
        Do While Not rs.EOF
            ' cc is only read, never assigned, so passing it ByRef leaves the caller's variable
            ' unchanged.
            F_ContiProventiPrivati = F_ContiProventiPrivati & " " & cc & ".idconto =  " & rs.Fields("idconto").Value & " or "
            rs.MoveNext()
        Loop
        rs.Close()
        F_ContiProventiPrivati = Left(F_ContiProventiPrivati, Len(F_ContiProventiPrivati) - 3)


    End Function
    ' Funzione che restituisce la stringa delle clausole per controllare da quali  conti vedere i totali da hiden
    Function F_ContiProventiFundRaising(ByRef cc As String) As String


        F_ContiProventiFundRaising = ""
        Dim rs As New ADODB.Recordset

        ' Exact match on group A.1.3 under idmastro 1. These accounts are also among those matched
        ' by the 'A%' pattern in F_ContiProventi, unless one of them is the id that function
        ' excludes.
        rs.Open("SELECT  * From conti where idgruppi like 'A.1.3' and idmastro = 1 ", cn, ADODB.CursorTypeEnum.adOpenKeyset, ADODB.LockTypeEnum.adLockPessimistic)
        Do While Not rs.EOF
            F_ContiProventiFundRaising = F_ContiProventiFundRaising & " " & cc & ".idconto =  " & rs.Fields("idconto").Value & " or "
            rs.MoveNext()
        Loop
        rs.Close()
        ' The trim assumes the last four characters are " or ", which holds whenever the loop ran
        ' at least once.
        F_ContiProventiFundRaising = Left(F_ContiProventiFundRaising, Len(F_ContiProventiFundRaising) - 3)


    End Function
    ' Funzione che restituisce la stringa delle clausole per controllare da quali  conti vedere i totali da hiden
    Function F_ContiProventiAttivitàAccessorie(ByRef cc As String) As String


        F_ContiProventiAttivitàAccessorie = ""
        Dim rs As New ADODB.Recordset

        ' Selects group A.1.4, the code AggiornaCee describes as income from accessory activities;
        ' idmastro 1, as for every A.1.x query here.
        rs.Open("SELECT  * From conti where idgruppi like 'A.1.4' and idmastro = 1 ", cn, ADODB.CursorTypeEnum.adOpenKeyset, ADODB.LockTypeEnum.adLockPessimistic)
        Do While Not rs.EOF
            F_ContiProventiAttivitàAccessorie = F_ContiProventiAttivitàAccessorie & " " & cc & ".idconto =  " & rs.Fields("idconto").Value & " or "
            rs.MoveNext()
        Loop
        rs.Close()
        F_ContiProventiAttivitàAccessorie = Left(F_ContiProventiAttivitàAccessorie, Len(F_ContiProventiAttivitàAccessorie) - 3)


    End Function
    ' Funzione che restituisce la stringa delle clausole per controllare da quali  conti vedere i totali da hiden
    Function F_ContiProventiDonazioniPrivati(ByRef cc As String) As String


        F_ContiProventiDonazioniPrivati = ""
        Dim rs As New ADODB.Recordset

        ' Selects group A.1.5 with idmastro 1; AggiornaCee stores a donations-from-private-parties
        ' description for this code.
        rs.Open("SELECT  * From conti where idgruppi like 'A.1.5' and idmastro = 1 ", cn, ADODB.CursorTypeEnum.adOpenKeyset, ADODB.LockTypeEnum.adLockPessimistic)
        Do While Not rs.EOF
            F_ContiProventiDonazioniPrivati = F_ContiProventiDonazioniPrivati & " " & cc & ".idconto =  " & rs.Fields("idconto").Value & " or "
            rs.MoveNext()
        Loop
        rs.Close()
        F_ContiProventiDonazioniPrivati = Left(F_ContiProventiDonazioniPrivati, Len(F_ContiProventiDonazioniPrivati) - 3)


    End Function
    ' Funzione che restituisce la stringa delle clausole per controllare da quali  conti vedere i totali da hiden
    Function F_ContiProventiApportoPartnersLocali(ByRef cc As String) As String


        F_ContiProventiApportoPartnersLocali = ""
        Dim rs As New ADODB.Recordset

        ' Selects group A.1.6 with idmastro 1, the code AggiornaCee labels as the contribution of
        ' local partners.
        rs.Open("SELECT  * From conti where idgruppi like 'A.1.6' and idmastro = 1 ", cn, ADODB.CursorTypeEnum.adOpenKeyset, ADODB.LockTypeEnum.adLockPessimistic)
        Do While Not rs.EOF
            F_ContiProventiApportoPartnersLocali = F_ContiProventiApportoPartnersLocali & " " & cc & ".idconto =  " & rs.Fields("idconto").Value & " or "
            rs.MoveNext()
        Loop
        rs.Close()
        F_ContiProventiApportoPartnersLocali = Left(F_ContiProventiApportoPartnersLocali, Len(F_ContiProventiApportoPartnersLocali) - 3)


    End Function
    ' Funzione che restituisce la stringa delle clausole per controllare da quali  conti vedere i totali da hiden
    Function F_ContiProventiApportoAltriPartners(ByRef cc As String) As String


        F_ContiProventiApportoAltriPartners = ""
        Dim rs As New ADODB.Recordset

        ' Selects group A.1.7 with idmastro 1, labelled by AggiornaCee as the contribution of
        ' other partners.
        rs.Open("SELECT  * From conti where idgruppi like 'A.1.7' and idmastro = 1 ", cn, ADODB.CursorTypeEnum.adOpenKeyset, ADODB.LockTypeEnum.adLockPessimistic)
        Do While Not rs.EOF
            F_ContiProventiApportoAltriPartners = F_ContiProventiApportoAltriPartners & " " & cc & ".idconto =  " & rs.Fields("idconto").Value & " or "
            rs.MoveNext()
        Loop
        rs.Close()
        F_ContiProventiApportoAltriPartners = Left(F_ContiProventiApportoAltriPartners, Len(F_ContiProventiApportoAltriPartners) - 3)


    End Function
    ' Funzione che restituisce la stringa delle clausole per controllare da quali  conti vedere i totali da hiden
    Function F_ContiProventiApportoONG(ByRef cc As String) As String


        F_ContiProventiApportoONG = ""
        Dim rs As New ADODB.Recordset

        ' Selects group A.1.8 with idmastro 1, the ONG contribution code in AggiornaCee.
        rs.Open("SELECT  * From conti where idgruppi like 'A.1.8' and idmastro = 1 ", cn, ADODB.CursorTypeEnum.adOpenKeyset, ADODB.LockTypeEnum.adLockPessimistic)
        Do While Not rs.EOF
            F_ContiProventiApportoONG = F_ContiProventiApportoONG & " " & cc & ".idconto =  " & rs.Fields("idconto").Value & " or "
            rs.MoveNext()
        Loop
        rs.Close()
        F_ContiProventiApportoONG = Left(F_ContiProventiApportoONG, Len(F_ContiProventiApportoONG) - 3)


    End Function
    ' Funzione che restituisce la stringa delle clausole per controllare da quali  conti vedere i totali da hiden
    Function F_ContiProventiCashPLocali(ByRef cc As String) As String


        F_ContiProventiCashPLocali = ""
        Dim rs As New ADODB.Recordset

        ' Selects group A.1.9 with idmastro 1. Without a wildcard, this pattern cannot also match
        ' longer codes such as A.1.90.
        rs.Open("SELECT  * From conti where idgruppi like 'A.1.9' and idmastro = 1 ", cn, ADODB.CursorTypeEnum.adOpenKeyset, ADODB.LockTypeEnum.adLockPessimistic)
        Do While Not rs.EOF
            F_ContiProventiCashPLocali = F_ContiProventiCashPLocali & " " & cc & ".idconto =  " & rs.Fields("idconto").Value & " or "
            rs.MoveNext()
        Loop
        rs.Close()
        F_ContiProventiCashPLocali = Left(F_ContiProventiCashPLocali, Len(F_ContiProventiCashPLocali) - 3)


    End Function
    ' Funzione che restituisce la stringa delle clausole per controllare da quali  conti vedere i totali da hiden
    Function F_DebitiVDonors(ByRef cc As String) As String


        F_DebitiVDonors = ""
        Dim rs As New ADODB.Recordset

        ' The B.IV.x queries switch to idmastro 2. 'B.IV.1' matches only that exact code, not
        ' 'B.IV.10', so this result and that of F_ContoTransitorioProgetti share no accounts.
        rs.Open("SELECT  * From conti where idgruppi like 'B.IV.1' and idmastro = 2 ", cn, ADODB.CursorTypeEnum.adOpenKeyset, ADODB.LockTypeEnum.adLockPessimistic)
        Do While Not rs.EOF
            F_DebitiVDonors = F_DebitiVDonors & " " & cc & ".idconto =  " & rs.Fields("idconto").Value & " or "
            rs.MoveNext()
        Loop
        rs.Close()
        F_DebitiVDonors = Left(F_DebitiVDonors, Len(F_DebitiVDonors) - 3)


    End Function
    ' Funzione che restituisce la stringa delle clausole per controllare da quali  conti vedere i totali da hiden
    Function F_FondoDonazioniDaPrivati(ByRef cc As String) As String


        F_FondoDonazioniDaPrivati = ""
        Dim rs As New ADODB.Recordset

        ' Group B.IV.2 with idmastro 2. AggiornaCee gives both B.IV.2 and B.IV.5 a description
        ' about donations from private parties, so the code, not the function name, decides which
        ' accounts are returned.
        rs.Open("SELECT  * From conti where idgruppi like 'B.IV.2' and idmastro = 2 ", cn, ADODB.CursorTypeEnum.adOpenKeyset, ADODB.LockTypeEnum.adLockPessimistic)
        Do While Not rs.EOF
            F_FondoDonazioniDaPrivati = F_FondoDonazioniDaPrivati & " " & cc & ".idconto =  " & rs.Fields("idconto").Value & " or "
            rs.MoveNext()
        Loop
        rs.Close()
        F_FondoDonazioniDaPrivati = Left(F_FondoDonazioniDaPrivati, Len(F_FondoDonazioniDaPrivati) - 3)


    End Function


    ' Funzione che restituisce la stringa delle clausole per controllare da quali  conti vedere i totali da hiden
    Function F_FondoDaFundRaising(ByRef cc As String) As String


        F_FondoDaFundRaising = ""
        Dim rs As New ADODB.Recordset

        ' Group B.IV.3 with idmastro 2, the fund code AggiornaCee ties to fund raising.
        rs.Open("SELECT  * From conti where idgruppi like 'B.IV.3' and idmastro = 2 ", cn, ADODB.CursorTypeEnum.adOpenKeyset, ADODB.LockTypeEnum.adLockPessimistic)
        Do While Not rs.EOF
            F_FondoDaFundRaising = F_FondoDaFundRaising & " " & cc & ".idconto =  " & rs.Fields("idconto").Value & " or "
            rs.MoveNext()
        Loop
        rs.Close()
        F_FondoDaFundRaising = Left(F_FondoDaFundRaising, Len(F_FondoDaFundRaising) - 3)


    End Function
    ' Funzione che restituisce la stringa delle clausole per controllare da quali  conti vedere i totali da hiden
    Function F_FondoDaAttivitaAccessorie(ByRef cc As String) As String


        F_FondoDaAttivitaAccessorie = ""
        Dim rs As New ADODB.Recordset

        ' Group B.IV.4 with idmastro 2, the fund code AggiornaCee ties to accessory activities.
        rs.Open("SELECT  * From conti where idgruppi like 'B.IV.4' and idmastro = 2 ", cn, ADODB.CursorTypeEnum.adOpenKeyset, ADODB.LockTypeEnum.adLockPessimistic)
        Do While Not rs.EOF
            F_FondoDaAttivitaAccessorie = F_FondoDaAttivitaAccessorie & " " & cc & ".idconto =  " & rs.Fields("idconto").Value & " or "
            rs.MoveNext()
        Loop
        rs.Close()
        F_FondoDaAttivitaAccessorie = Left(F_FondoDaAttivitaAccessorie, Len(F_FondoDaAttivitaAccessorie) - 3)


    End Function
    ' Funzione che restituisce la stringa delle clausole per controllare da quali  conti vedere i totali da hiden
    Function F_FondoDaDonazioniPrivati(ByRef cc As String) As String


        F_FondoDaDonazioniPrivati = ""
        Dim rs As New ADODB.Recordset

        ' Group B.IV.5 with idmastro 2; see F_FondoDonazioniDaPrivati for the similarly described
        ' B.IV.2.
        rs.Open("SELECT  * From conti where idgruppi like 'B.IV.5' and idmastro = 2 ", cn, ADODB.CursorTypeEnum.adOpenKeyset, ADODB.LockTypeEnum.adLockPessimistic)
        Do While Not rs.EOF
            F_FondoDaDonazioniPrivati = F_FondoDaDonazioniPrivati & " " & cc & ".idconto =  " & rs.Fields("idconto").Value & " or "
            rs.MoveNext()
        Loop
        rs.Close()
        F_FondoDaDonazioniPrivati = Left(F_FondoDaDonazioniPrivati, Len(F_FondoDaDonazioniPrivati) - 3)


    End Function
    ' Funzione che restituisce la stringa delle clausole per controllare da quali  conti vedere i totali da hiden
    Function F_FondoDaPartnersLocali(ByRef cc As String) As String


        F_FondoDaPartnersLocali = ""
        Dim rs As New ADODB.Recordset

        ' Group B.IV.6 with idmastro 2, described in AggiornaCee as the contribution of local
        ' partners.
        rs.Open("SELECT  * From conti where idgruppi like 'B.IV.6' and idmastro = 2 ", cn, ADODB.CursorTypeEnum.adOpenKeyset, ADODB.LockTypeEnum.adLockPessimistic)
        Do While Not rs.EOF
            F_FondoDaPartnersLocali = F_FondoDaPartnersLocali & " " & cc & ".idconto =  " & rs.Fields("idconto").Value & " or "
            rs.MoveNext()
        Loop
        rs.Close()
        F_FondoDaPartnersLocali = Left(F_FondoDaPartnersLocali, Len(F_FondoDaPartnersLocali) - 3)


    End Function
    ' Funzione che restituisce la stringa delle clausole per controllare da quali  conti vedere i totali da hiden
    Function F_FondoDaCashPartnersLocali(ByRef cc As String) As String


        F_FondoDaCashPartnersLocali = ""
        Dim rs As New ADODB.Recordset

        ' Filters B.IV.7, the code AggiornaCee describes as the fund from other partners'
        ' contribution.
        rs.Open("SELECT  * From conti where idgruppi like 'B.IV.7' and idmastro = 2 ", cn, ADODB.CursorTypeEnum.adOpenKeyset, ADODB.LockTypeEnum.adLockPessimistic)
        Do While Not rs.EOF
            F_FondoDaCashPartnersLocali = F_FondoDaCashPartnersLocali & " " & cc & ".idconto =  " & rs.Fields("idconto").Value & " or "
            rs.MoveNext()
        Loop
        rs.Close()
        F_FondoDaCashPartnersLocali = Left(F_FondoDaCashPartnersLocali, Len(F_FondoDaCashPartnersLocali) - 3)


    End Function
    ' Funzione che restituisce la stringa delle clausole per controllare da quali  conti vedere i totali da hiden
    Function F_FondoApportoCashPartnersLocali(ByRef cc As String) As String


        F_FondoApportoCashPartnersLocali = ""
        Dim rs As New ADODB.Recordset

        ' Filters B.IV.9, the code AggiornaCee describes as the cash contribution of local
        ' partners; the selection is fixed by this literal alone.
        rs.Open("SELECT  * From conti where idgruppi like 'B.IV.9' and idmastro = 2 ", cn, ADODB.CursorTypeEnum.adOpenKeyset, ADODB.LockTypeEnum.adLockPessimistic)
        Do While Not rs.EOF
            F_FondoApportoCashPartnersLocali = F_FondoApportoCashPartnersLocali & " " & cc & ".idconto =  " & rs.Fields("idconto").Value & " or "
            rs.MoveNext()
        Loop
        rs.Close()
        F_FondoApportoCashPartnersLocali = Left(F_FondoApportoCashPartnersLocali, Len(F_FondoApportoCashPartnersLocali) - 3)


    End Function
    ' Funzione che restituisce la stringa delle clausole per controllare da quali  conti vedere i totali da hiden
    Function F_ContoTransitorioProgetti(ByRef cc As String) As String


        F_ContoTransitorioProgetti = ""
        Dim rs As New ADODB.Recordset

        ' Exact match on 'B.IV.10' with idmastro 2, the code AggiornaCee labels as the transit
        ' account for project management.
        rs.Open("SELECT  * From conti where idgruppi like 'B.IV.10' and idmastro = 2 ", cn, ADODB.CursorTypeEnum.adOpenKeyset, ADODB.LockTypeEnum.adLockPessimistic)
        Do While Not rs.EOF
            F_ContoTransitorioProgetti = F_ContoTransitorioProgetti & " " & cc & ".idconto =  " & rs.Fields("idconto").Value & " or "
            rs.MoveNext()
        Loop
        rs.Close()
        F_ContoTransitorioProgetti = Left(F_ContoTransitorioProgetti, Len(F_ContoTransitorioProgetti) - 3)


    End Function
    ' Funzione che restituisce la stringa delle clausole per controllare da quali  conti vedere i totali da hiden
    Function F_ChiaveTotaliProgetti(ByRef cc As String) As String


        F_ChiaveTotaliProgetti = ""
        Dim rs As New ADODB.Recordset

        ' The only query here using idmastro 4; group B.01 is the code AggiornaCee describes as
        ' project realization expenses.
        rs.Open("SELECT  * From conti where idgruppi like 'B.01' and idmastro = 4 ", cn, ADODB.CursorTypeEnum.adOpenKeyset, ADODB.LockTypeEnum.adLockPessimistic)
        Do While Not rs.EOF
            F_ChiaveTotaliProgetti = F_ChiaveTotaliProgetti & " " & cc & ".idconto =  " & rs.Fields("idconto").Value & " or "
            rs.MoveNext()
        Loop
        rs.Close()
        F_ChiaveTotaliProgetti = Left(F_ChiaveTotaliProgetti, Len(F_ChiaveTotaliProgetti) - 3)


    End Function

    ''' <summary>
    ''' Writes the gruppicogericlcee rows for the codes the functions above filter on. Each block
    ''' opens the row for one idcodice and idmacro, adds it if absent, sets its fields, saves and
    ''' closes. Running it again rewrites the same values, so it adds no duplicates as long as each
    ''' pair has at most one row; if several exist, only the first one returned is updated.
    ''' </summary>
    Private Sub AggiornaCee()
        Dim Rs As ADODB.Recordset
        ' Each block takes rrcd1 again because the previous block set Rs to Nothing after closing
        ' it.
        Rs = rrcd1
        ' The parts are joined with vbCrLf; line breaks are plain whitespace to SQL, so the query
        ' reads the same as a single line.
        sql = "select * from gruppicogericlcee "
        sql = sql & vbCrLf & " where "
        sql = sql & vbCrLf & " idcodice = 'A.1.1'"
        sql = sql & vbCrLf & " and idmacro = 3"
        Rs.Open(sql, cn, ADODB.CursorTypeEnum.adOpenKeyset, ADODB.LockTypeEnum.adLockPessimistic)
        ' A.1.1 is handled differently from all later codes: it is renamed only when already
        ' present, no row is inserted, and its other fields are left as they are.
        If Rs.EOF = False Then
            Rs.Fields("conto").Value = "Proventi dei progetti"
            Rs.Update()
        End If
        Rs.Close()
        ' Releasing Rs here and reassigning it below gives each block a fresh start; the same
        ' sequence repeats for every code.
        Rs = Nothing


        Rs = rrcd1
        sql = "select * from gruppicogericlcee "
        sql = sql & vbCrLf & " where "
        sql = sql & vbCrLf & " idcodice = 'A.1.2'"
        sql = sql & vbCrLf & " and idmacro = 3"
        Rs.Open(sql, cn, ADODB.CursorTypeEnum.adOpenKeyset, ADODB.LockTypeEnum.adLockPessimistic)
        ' When the lookup finds nothing, AddNew starts a new row; otherwise the assignments below
        ' overwrite the current row, so the block works as an insert or an update.
        If Rs.EOF = True Then
            Rs.AddNew()
        End If

        ' On an existing row these key assignments rewrite the same values. On a new row they make
        ' the row match this query, so the next run updates it instead of adding another.
        Rs.Fields("IdCodice").Value = "A.1.2"
        Rs.Fields("IdMacro").Value = 3

        ' Every A.1.x row gets ordine 2 and IDMacroContiCoge 1; that 1 equals the idmastro the
        ' A.1.x query functions filter on.
        Rs.Fields("ordine").Value = 2
        Rs.Fields("IDMacroContiCoge").Value = 1

        ' The text, including its trailing space, is stored exactly as written.
        Rs.Fields("conto").Value = "Proventi da donazioni da Privati "


        ' Update must come before Close: ADO raises an error when a recordset is closed while an
        ' edit or AddNew is pending.
        Rs.Update()

        Rs.Close()
        Rs = Nothing

        Rs = rrcd1
        sql = "select * from gruppicogericlcee "
        sql = sql & vbCrLf & " where "
        sql = sql & vbCrLf & " idcodice = 'A.1.3'"
        sql = sql & vbCrLf & " and idmacro = 3"
        Rs.Open(sql, cn, ADODB.CursorTypeEnum.adOpenKeyset, ADODB.LockTypeEnum.adLockPessimistic)
        ' Same insert-or-update pattern as A.1.2, with only the code and description changing.
        If Rs.EOF = True Then
            Rs.AddNew()
        End If

        Rs.Fields("IdCodice").Value = "A.1.3"
        Rs.Fields("IdMacro").Value = 3
        ' The same ordine value is used for every A.1.x code, so ordine alone does not tell these
        ' rows apart.
        Rs.Fields("ordine").Value = 2
        Rs.Fields("IDMacroContiCoge").Value = 1

        Rs.Fields("conto").Value = "Proventi da Fund raising"


        Rs.Update()

        Rs.Close()
        Rs = Nothing


        Rs = rrcd1
        sql = "select * from gruppicogericlcee "
        sql = sql & vbCrLf & " where "
        sql = sql & vbCrLf & " idcodice = 'A.1.4'"
        sql = sql & vbCrLf & " and idmacro = 3"
        Rs.Open(sql, cn, ADODB.CursorTypeEnum.adOpenKeyset, ADODB.LockTypeEnum.adLockPessimistic)
        ' A.1.4 follows the same pattern; the lookup filters on idmacro 3, so a row with this code
        ' under another idmacro is not touched.
        If Rs.EOF = True Then
            Rs.AddNew()
        End If

        Rs.Fields("IdCodice").Value = "A.1.4"
        Rs.Fields("IdMacro").Value = 3
        Rs.Fields("ordine").Value = 2
        Rs.Fields("IDMacroContiCoge").Value = 1

        Rs.Fields("conto").Value = "Proventi da attività accessorie"


        Rs.Update()

        Rs.Close()
        Rs = Nothing


        Rs = rrcd1
        sql = "select * from gruppicogericlcee "
        sql = sql & vbCrLf & " where "
        sql = sql & vbCrLf & " idcodice = 'A.1.5'"
        sql = sql & vbCrLf & " and idmacro = 3"
        Rs.Open(sql, cn, ADODB.CursorTypeEnum.adOpenKeyset, ADODB.LockTypeEnum.adLockPessimistic)
        ' A.1.5: inserted if missing, otherwise overwritten with the values below.
        If Rs.EOF = True Then
            Rs.AddNew()
        End If

        Rs.Fields("IdCodice").Value = "A.1.5"
        Rs.Fields("IdMacro").Value = 3
        Rs.Fields("ordine").Value = 2
        Rs.Fields("IDMacroContiCoge").Value = 1

        Rs.Fields("conto").Value = "Proventi Progetti Per Donazioni da Privati"


        Rs.Update()

        Rs.Close()
        Rs = Nothing

        Rs = rrcd1
        sql = "select * from gruppicogericlcee "
        sql = sql & vbCrLf & " where "
        sql = sql & vbCrLf & " idcodice = 'A.1.6'"
        sql = sql & vbCrLf & " and idmacro = 3"
        Rs.Open(sql, cn, ADODB.CursorTypeEnum.adOpenKeyset, ADODB.LockTypeEnum.adLockPessimistic)
        ' A.1.6: inserted if missing, otherwise overwritten with the values below.
        If Rs.EOF = True Then
            Rs.AddNew()
        End If

        Rs.Fields("IdCodice").Value = "A.1.6"
        Rs.Fields("IdMacro").Value = 3
        Rs.Fields("ordine").Value = 2
        Rs.Fields("IDMacroContiCoge").Value = 1

        Rs.Fields("conto").Value = "Proventi Progetti per Apporto Partners Locali"


        Rs.Update()

        Rs.Close()
        Rs = Nothing

        Rs = rrcd1
        sql = "select * from gruppicogericlcee "
        sql = sql & vbCrLf & " where "
        sql = sql & vbCrLf & " idcodice = 'A.1.7'"
        sql = sql & vbCrLf & " and idmacro = 3"

        Rs.Open(sql, cn, ADODB.CursorTypeEnum.adOpenKeyset, ADODB.LockTypeEnum.adLockPessimistic)
        ' A.1.7: inserted if missing, otherwise overwritten with the values below.
        If Rs.EOF = True Then
            Rs.AddNew()
        End If

        Rs.Fields("IdCodice").Value = "A.1.7"
        Rs.Fields("IdMacro").Value = 3
        Rs.Fields("ordine").Value = 2
        Rs.Fields("IDMacroContiCoge").Value = 1

        Rs.Fields("conto").Value = "Proventi Progetti Per apporto di Altri Partners"


        Rs.Update()

        Rs.Close()
        Rs = Nothing

        Rs = rrcd1
        sql = "select * from gruppicogericlcee "
        sql = sql & vbCrLf & " where "
        sql = sql & vbCrLf & " idcodice = 'A.1.8'"
        sql = sql & vbCrLf & " and idmacro = 3"

        Rs.Open(sql, cn, ADODB.CursorTypeEnum.adOpenKeyset, ADODB.LockTypeEnum.adLockPessimistic)
        ' A.1.8: inserted if missing, otherwise overwritten with the values below.
        If Rs.EOF = True Then
            Rs.AddNew()
        End If

        Rs.Fields("IdCodice").Value = "A.1.8"
        Rs.Fields("IdMacro").Value = 3
        Rs.Fields("ordine").Value = 2
        Rs.Fields("IDMacroContiCoge").Value = 1

        Rs.Fields("conto").Value = "Proventi Progetti Per Apporto ONG"


        Rs.Update()

        Rs.Close()
        Rs = Nothing

        Rs = rrcd1
        sql = "select * from gruppicogericlcee "
        sql = sql & vbCrLf & " where "
        sql = sql & vbCrLf & " idcodice = 'A.1.9'"
        sql = sql & vbCrLf & " and idmacro = 3"

        Rs.Open(sql, cn, ADODB.CursorTypeEnum.adOpenKeyset, ADODB.LockTypeEnum.adLockPessimistic)
        ' A.1.9 is the last of the idmacro 3 codes.
        If Rs.EOF = True Then
            Rs.AddNew()
        End If

        Rs.Fields("IdCodice").Value = "A.1.9"
        Rs.Fields("IdMacro").Value = 3
        Rs.Fields("ordine").Value = 2
        Rs.Fields("IDMacroContiCoge").Value = 1

        Rs.Fields("conto").Value = "Progetti per Apporto Cash di Partners Loc"


        Rs.Update()

        Rs.Close()
        Rs = Nothing

        Rs = rrcd1
        sql = "select * from gruppicogericlcee "
        sql = sql & vbCrLf & " where "
        sql = sql & vbCrLf & " idcodice = 'B.IV.1'"
        ' From here the B.IV rows use idmacro 2; they also get ordine 1 and IDMacroContiCoge 2,
        ' matching the idmastro 2 of the B.IV query functions.
        sql = sql & vbCrLf & " and idmacro = 2"

        Rs.Open(sql, cn, ADODB.CursorTypeEnum.adOpenKeyset, ADODB.LockTypeEnum.adLockPessimistic)
        If Rs.EOF = True Then
            Rs.AddNew()
        End If

        Rs.Fields("IdCodice").Value = "B.IV.1"
        Rs.Fields("IdMacro").Value = 2
        Rs.Fields("ordine").Value = 1
        Rs.Fields("IDMacroContiCoge").Value = 2

        Rs.Fields("conto").Value = "Debiti V/Donor per Anticipi"


        Rs.Update()

        Rs.Close()
        Rs = Nothing

        Rs = rrcd1
        sql = "select * from gruppicogericlcee "
        sql = sql & vbCrLf & " where "
        sql = sql & vbCrLf & " idcodice = 'B.IV.2'"
        sql = sql & vbCrLf & " and IDMacro = 2"
        Rs.Open(sql, cn, ADODB.CursorTypeEnum.adOpenKeyset, ADODB.LockTypeEnum.adLockPessimistic)
        ' From B.IV.2 onward the filter is spelled IDMacro, but it refers to the same column as
        ' the idmacro filter above.
        If Rs.EOF = True Then
            Rs.AddNew()
        End If

        Rs.Fields("IdCodice").Value = "B.IV.2"
        Rs.Fields("IdMacro").Value = 2
        Rs.Fields("ordine").Value = 1
        Rs.Fields("IDMacroContiCoge").Value = 2

        Rs.Fields("conto").Value = "Fdi Acc. per progettti -da donazioni da Privati "


        Rs.Update()

        Rs.Close()
        Rs = Nothing

        Rs = rrcd1
        sql = "select * from gruppicogericlcee "
        sql = sql & vbCrLf & " where "
        sql = sql & vbCrLf & " idcodice = 'B.IV.3'"
        sql = sql & vbCrLf & " and IDMacro = 2"
        Rs.Open(sql, cn, ADODB.CursorTypeEnum.adOpenKeyset, ADODB.LockTypeEnum.adLockPessimistic)
        ' B.IV.3: inserted if missing, otherwise overwritten.
        If Rs.EOF = True Then
            Rs.AddNew()
        End If

        Rs.Fields("IdCodice").Value = "B.IV.3"
        Rs.Fields("IdMacro").Value = 2
        Rs.Fields("ordine").Value = 1
        Rs.Fields("IDMacroContiCoge").Value = 2

        Rs.Fields("conto").Value = "Fdi Acc. per progettti -da Fund raising"


        Rs.Update()

        Rs.Close()
        Rs = Nothing

        Rs = rrcd1
        sql = "select * from gruppicogericlcee "
        sql = sql & vbCrLf & " where "
        sql = sql & vbCrLf & " idcodice = 'B.IV.4'"
        sql = sql & vbCrLf & " and IDMacro = 2"
        Rs.Open(sql, cn, ADODB.CursorTypeEnum.adOpenKeyset, ADODB.LockTypeEnum.adLockPessimistic)
        ' B.IV.4: inserted if missing, otherwise overwritten.
        If Rs.EOF = True Then
            Rs.AddNew()
        End If

        Rs.Fields("IdCodice").Value = "B.IV.4"
        Rs.Fields("IdMacro").Value = 2
        Rs.Fields("ordine").Value = 1
        Rs.Fields("IDMacroContiCoge").Value = 2

        Rs.Fields("conto").Value = "Fdi Acc. per progettti -da attività accessorie"


        Rs.Update()

        Rs.Close()
        Rs = Nothing

        Rs = rrcd1
        sql = "select * from gruppicogericlcee "
        sql = sql & vbCrLf & " where "
        sql = sql & vbCrLf & " idcodice = 'B.IV.5'"
        sql = sql & vbCrLf & " and IDMacro = 2"
        Rs.Open(sql, cn, ADODB.CursorTypeEnum.adOpenKeyset, ADODB.LockTypeEnum.adLockPessimistic)
        ' B.IV.5: inserted if missing, otherwise overwritten.
        If Rs.EOF = True Then
            Rs.AddNew()
        End If

        Rs.Fields("IdCodice").Value = "B.IV.5"
        Rs.Fields("IdMacro").Value = 2
        Rs.Fields("ordine").Value = 1
        Rs.Fields("IDMacroContiCoge").Value = 2

        Rs.Fields("conto").Value = "Fdi Acc. per progettti - Donazioni da Privati"


        Rs.Update()

        Rs.Close()
        Rs = Nothing

        Rs = rrcd1
        sql = "select * from gruppicogericlcee "
        sql = sql & vbCrLf & " where "
        sql = sql & vbCrLf & " idcodice = 'B.IV.6'"
        sql = sql & vbCrLf & " and IDMacro = 2"
        Rs.Open(sql, cn, ADODB.CursorTypeEnum.adOpenKeyset, ADODB.LockTypeEnum.adLockPessimistic)
        ' B.IV.6: inserted if missing, otherwise overwritten.
        If Rs.EOF = True Then
            Rs.AddNew()
        End If

        Rs.Fields("IdCodice").Value = "B.IV.6"
        Rs.Fields("IdMacro").Value = 2
        Rs.Fields("ordine").Value = 1
        Rs.Fields("IDMacroContiCoge").Value = 2

        Rs.Fields("conto").Value = "Fdi Acc. per progettti - Apporto Partners Locali"


        Rs.Update()

        Rs.Close()
        Rs = Nothing

        Rs = rrcd1
        sql = "select * from gruppicogericlcee "
        sql = sql & vbCrLf & " where "
        sql = sql & vbCrLf & " idcodice = 'B.IV.7'"
        sql = sql & vbCrLf & " and IDMacro = 2"

        Rs.Open(sql, cn, ADODB.CursorTypeEnum.adOpenKeyset, ADODB.LockTypeEnum.adLockPessimistic)
        ' B.IV.7: inserted if missing, otherwise overwritten.
        If Rs.EOF = True Then
            Rs.AddNew()
        End If

        Rs.Fields("IdCodice").Value = "B.IV.7"
        Rs.Fields("IdMacro").Value = 2
        Rs.Fields("ordine").Value = 1
        Rs.Fields("IDMacroContiCoge").Value = 2

        Rs.Fields("conto").Value = "Fdi Acc. per progettti - apporto di Altri Partners"


        Rs.Update()

        Rs.Close()
        Rs = Nothing

        Rs = rrcd1
        sql = "select * from gruppicogericlcee "
        sql = sql & vbCrLf & " where "
        sql = sql & vbCrLf & " idcodice = 'B.IV.8'"
        sql = sql & vbCrLf & " and IDMacro = 2"

        Rs.Open(sql, cn, ADODB.CursorTypeEnum.adOpenKeyset, ADODB.LockTypeEnum.adLockPessimistic)
        ' B.IV.8 is kept here with the same idmacro, ordine and IDMacroContiCoge values as the
        ' other B.IV rows.
        If Rs.EOF = True Then
            Rs.AddNew()
        End If

        Rs.Fields("IdCodice").Value = "B.IV.8"
        Rs.Fields("IdMacro").Value = 2
        Rs.Fields("ordine").Value = 1
        Rs.Fields("IDMacroContiCoge").Value = 2

        Rs.Fields("conto").Value = "Fdi Acc. per progettti - Apporto ONG"


        Rs.Update()

        Rs.Close()
        Rs = Nothing

        Rs = rrcd1
        sql = "select * from gruppicogericlcee "
        sql = sql & vbCrLf & " where "
        sql = sql & vbCrLf & " idcodice = 'B.IV.9'"
        sql = sql & vbCrLf & " and IDMacro = 2"

        Rs.Open(sql, cn, ADODB.CursorTypeEnum.adOpenKeyset, ADODB.LockTypeEnum.adLockPessimistic)
        ' B.IV.9: inserted if missing, otherwise overwritten.
        If Rs.EOF = True Then
            Rs.AddNew()
        End If

        Rs.Fields("IdCodice").Value = "B.IV.9"
        Rs.Fields("IdMacro").Value = 2
        Rs.Fields("ordine").Value = 1
        Rs.Fields("IDMacroContiCoge").Value = 2

        Rs.Fields("conto").Value = "Fdi Acc. per progettti - Apporto Cash di Partners Loc"


        Rs.Update()

        Rs.Close()
        Rs = Nothing

        Rs = rrcd1
        sql = "select * from gruppicogericlcee "
        sql = sql & vbCrLf & " where "
        sql = sql & vbCrLf & " idcodice = 'B.IV.10'"
        sql = sql & vbCrLf & " and IDMacro = 2"

        Rs.Open(sql, cn, ADODB.CursorTypeEnum.adOpenKeyset, ADODB.LockTypeEnum.adLockPessimistic)
        ' The filter uses =, so 'B.IV.10' is looked up exactly and never mixed up with the B.IV.1
        ' row.
        If Rs.EOF = True Then
            Rs.AddNew()
        End If

        Rs.Fields("IdCodice").Value = "B.IV.10"
        Rs.Fields("IdMacro").Value = 2
        Rs.Fields("ordine").Value = 1
        Rs.Fields("IDMacroContiCoge").Value = 2

        Rs.Fields("conto").Value = "Conto transitorio per gestione progetti"


        Rs.Update()

        Rs.Close()
        Rs = Nothing

        Rs = rrcd1
        sql = "select * from gruppicogericlcee "
        sql = sql & vbCrLf & " where "
        sql = sql & vbCrLf & " idcodice = 'B.01'"
        ' B.01 uses idmacro 4, and its IDMacroContiCoge of 4 equals the idmastro that
        ' F_ChiaveTotaliProgetti filters on.
        sql = sql & vbCrLf & " and IDMacro = 4"

        Rs.Open(sql, cn, ADODB.CursorTypeEnum.adOpenKeyset, ADODB.LockTypeEnum.adLockPessimistic)
        If Rs.EOF = True Then
            Rs.AddNew()
        End If

        Rs.Fields("IdCodice").Value = "B.01"
        Rs.Fields("IdMacro").Value = 4
        ' Unlike the B.IV rows, B.01 gets ordine 2, the same value as the A.1.x rows.
        Rs.Fields("ordine").Value = 2
        Rs.Fields("IDMacroContiCoge").Value = 4

        Rs.Fields("conto").Value = "Spese Per la Realizzazione dei Progetti"


        ' The final save; each block commits on its own, so a failure here leaves all the earlier
        ' codes already written.
        Rs.Update()

        Rs.Close()
        ' Rs is released after the last block; nothing reopens it in this routine.
        Rs = Nothing

    End Sub


End Module
