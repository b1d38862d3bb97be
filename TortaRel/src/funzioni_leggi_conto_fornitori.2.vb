' Reads single values about projects, open donations, received donations and their detail rows
' from the database, and fills one array of site ids. Each function builds a SQL string around an
' argument passed through ValoreNumerico, opens a recordset on the connection cn, takes a value
' from the first row if there is one, and closes the recordset. An argument for which IsNt is
' true, or an empty result, leaves the preset default, usually 0. F_QuotaControparteDonazione and
' F_QuotaOngDonazione first call F_Donazione to turn a received-donation key into the idDonazione
' that donazionidettagli is keyed on. CaricaArraySediStato reads and writes id_stato,
' ArraySediStati, NumArrS and i, which are not declared in it.
Partial Module funzioni_leggi_conto_fornitori

    ''' <summary>
    ''' Returns an idContoSad used by the project's open donations, or 0 when the project argument
    ''' fails IsNt or no donation has a positive idContoSad.
    ''' </summary>
    Public Function F_idOneriSad(ByRef C_Progetto As Object) As Double
        F_idOneriSad = 0
        If IsNt(C_Progetto) Then Exit Function
        Dim rsc As New ADODB.Recordset
        With rsc
            ' GROUP BY collapses repeated account ids to one row each, and the filter idContoSad >
            ' 0 drops zero and negative ids. With no ORDER BY, when a project uses two accounts,
            ' which one comes first is left to the database.
            .Open("select idContoSad from donazioniaperte where idContoSad > 0 and idprogetto = " & ValoreNumerico(C_Progetto) & " group by idContoSad", cn, ADODB.CursorTypeEnum.adOpenKeyset, ADODB.LockTypeEnum.adLockPessimistic)
            If Not .EOF Then
                If Not IsNt(.Fields("idcontosad").Value) Then
                    F_idOneriSad = .Fields("idcontosad").Value
                End If
            End If
            .Close()
        End With
    End Function
    ''' <summary>
    ''' Returns the largest Quotaong among all detail rows of all open donations of the project. For
    ''' example, detail rows with 100, 250 and 80 give 250.
    ''' </summary>
    Public Function F_maxQuotaOngSad(ByRef C_Progetto As Object) As Double
        F_maxQuotaOngSad = 0
        If IsNt(C_Progetto) Then Exit Function
        Dim rsc As New ADODB.Recordset
        Dim sSql As String
        With rsc
            sSql = "select max(Quotaong) as importo from donazioniaperte "
            sSql = sSql & " inner join donazionidettagli on donazioniaperte.idautonumber = donazionidettagli.iddonazione"
            sSql = sSql & " where donazioniaperte.idprogetto = " & ValoreNumerico(C_Progetto)
            ' MAX with no GROUP BY yields one row even when nothing matches, with a null value.
            ' The IsNt check below turns that case into the default 0.
            .Open(sSql, cn, ADODB.CursorTypeEnum.adOpenKeyset, ADODB.LockTypeEnum.adLockPessimistic)
            If Not .EOF Then
                If Not IsNt(.Fields("importo").Value) Then
                    F_maxQuotaOngSad = .Fields("importo").Value
                End If
            End If
            .Close()
        End With
    End Function
    ''' <summary>
    ''' Works like F_maxQuotaOngSad but takes the maximum of QuotaControparte over the project's
    ''' joined detail rows. No matching rows gives 0.
    ''' </summary>
    Public Function F_maxQuotaPartnerSad(ByRef C_Progetto As Object) As Double
        F_maxQuotaPartnerSad = 0
        If IsNt(C_Progetto) Then Exit Function
        Dim rsc As New ADODB.Recordset
        Dim sSql As String
        With rsc
            sSql = "select max(QuotaControparte) as importo from donazioniaperte "
            sSql = sSql & " inner join donazionidettagli on donazioniaperte.idautonumber = donazionidettagli.iddonazione"
            sSql = sSql & " where donazioniaperte.idprogetto = " & ValoreNumerico(C_Progetto)
            .Open(sSql, cn, ADODB.CursorTypeEnum.adOpenKeyset, ADODB.LockTypeEnum.adLockPessimistic)
            If Not .EOF Then
                If Not IsNt(.Fields("importo").Value) Then
                    F_maxQuotaPartnerSad = .Fields("importo").Value
                End If
            End If
            .Close()
        End With
    End Function
    ''' <summary>
    ''' Works like F_maxQuotaOngSad but takes the maximum Importo over the project's joined detail
    ''' rows. No matching rows gives 0.
    ''' </summary>
    Public Function F_MaxImportoSad(ByRef C_Progetto As Object) As Double
        F_MaxImportoSad = 0
        If IsNt(C_Progetto) Then Exit Function
        Dim rsc As New ADODB.Recordset
        Dim sSql As String
        With rsc
            sSql = "select max(Importo) as importo from donazioniaperte "
            sSql = sSql & " inner join donazionidettagli on donazioniaperte.idautonumber = donazionidettagli.iddonazione"
            sSql = sSql & " where donazioniaperte.idprogetto = " & ValoreNumerico(C_Progetto)
            .Open(sSql, cn, ADODB.CursorTypeEnum.adOpenKeyset, ADODB.LockTypeEnum.adLockPessimistic)
            If Not .EOF Then
                If Not IsNt(.Fields("importo").Value) Then
                    F_MaxImportoSad = .Fields("importo").Value
                End If
            End If
            .Close()
        End With
    End Function
    ''' <summary>
    ''' Returns the ID of a project whose TitoloBreve contains the given text anywhere, or 0 when
    ''' the text fails IsNt or nothing matches.
    ''' </summary>
    Public Function F_IdTitoloBreve(ByVal Testo As String) As Long
        F_IdTitoloBreve = 0
        If IsNt(Testo) Then Exit Function
        Dim sSql As String
        Dim rsc As New ADODB.Recordset
        With rsc
            sSql = "SELECT ID from Progetti "
            sSql = sSql & " where "
            ' The text is wrapped in % on both sides, so this is a substring match. A short text
            ' can match several projects, and only the first row returned is used.
            sSql = sSql & " TitoloBreve like " & " '%" & Controlla_Likestringa(Testo) & "%'"
            .Open(sSql, cn, ADODB.CursorTypeEnum.adOpenKeyset, ADODB.LockTypeEnum.adLockPessimistic)
            If Not .EOF Then
                F_IdTitoloBreve = .Fields("id").Value
            End If
            .Close()
        End With
    End Function
    ''' <summary>
    ''' Returns an idContoPartner used by the project's open donations, or 0. It follows the same
    ''' pattern as F_idOneriSad but reads the partner account column.
    ''' </summary>
    Public Function F_idOneriPartner(ByRef C_Progetto As Object) As Double
        F_idOneriPartner = 0
        If IsNt(C_Progetto) Then Exit Function
        Dim rsc As New ADODB.Recordset
        With rsc
            .Open("select idContoPartner from donazioniaperte where idContoPartner > 0 and idprogetto = " & ValoreNumerico(C_Progetto) & " group by idContoPartner", cn, ADODB.CursorTypeEnum.adOpenKeyset, ADODB.LockTypeEnum.adLockPessimistic)
            If Not .EOF Then
                If Not IsNt(.Fields("idcontopartner").Value) Then
                    F_idOneriPartner = .Fields("idcontopartner").Value
                End If
            End If
            .Close()
        End With
    End Function
    ''' <summary>
    ''' The argument is compared to donazioniaperte.idautonumber. The descending order makes the
    ''' highest idcontroparte the one returned.
    ''' </summary>
    Public Function F_idPartner(ByRef C_Donazione As Object) As Decimal
        F_idPartner = 0
        If IsNt(C_Donazione) Then Exit Function
        Dim rs As New ADODB.Recordset
        sSql = "select "
        sSql = sSql & " idcontroparte "
        sSql = sSql & " from "
        sSql = sSql & " donazioniaperte inner join donazionidettagli on "
        sSql = sSql & " donazioniaperte.idautonumber = donazionidettagli.iddonazione"
        sSql = sSql & " where donazioniaperte.idautonumber = " & ValoreNumerico(C_Donazione) & " order by idcontroparte desc"
        With rs
            .Open(sSql, cn, ADODB.CursorTypeEnum.adOpenKeyset, ADODB.LockTypeEnum.adLockPessimistic)
            If Not .EOF Then
                ' A null idcontroparte on the top row leaves the result at 0, as does an empty
                ' result.
                If Not IsNt(.Fields("idcontroparte").Value) Then F_idPartner = .Fields("idcontroparte").Value
            End If
            .Close()
        End With
    End Function

    ''' <summary>
    ''' Returns the highest QuotaControparte among the detail rows of the donation that the
    ''' received-donation key refers to.
    ''' </summary>
    Public Function F_QuotaControparteDonazione(ByRef C_Donazione As Object) As Decimal
        F_QuotaControparteDonazione = 0
        If IsNt(C_Donazione) Then Exit Function
        Dim rs As New ADODB.Recordset
        sSql = "select "
        sSql = sSql & " QuotaControparte "
        sSql = sSql & " from "
        sSql = sSql & " donazionidettagli"
        ' F_Donazione also assigns sSql. The left operand of & is read before that call runs, so
        ' the partial query built above still ends up in the result. When no received donation
        ' matches, F_Donazione gives 0 and the filter becomes iddonazione = 0.
        sSql = sSql & " where iddonazione = " & F_Donazione(C_Donazione)
        ' The descending order makes the first row carry the largest quota, so reading only that
        ' row yields the maximum.
        sSql = sSql & " order by QuotaControparte desc"
        With rs
            .Open(sSql, cn, ADODB.CursorTypeEnum.adOpenKeyset, ADODB.LockTypeEnum.adLockPessimistic)
            If Not .EOF Then
                If Not IsNt(.Fields("quotacontroparte").Value) Then F_QuotaControparteDonazione = .Fields("quotacontroparte").Value
            End If
            .Close()
        End With
    End Function

    ''' <summary>
    ''' Returns the latest DataFine among the collections recorded for a received donation. If that
    ''' is unavailable, it returns the donation's own DataDonazione. If neither gives a value, the
    ''' result stays at today's date.
    ''' </summary>
    Public Function F_DataUltima(ByRef C_Donazione As Object) As Date
        F_DataUltima = Today
        If IsNt(C_Donazione) Then Exit Function
        Dim rs As New ADODB.Recordset
        sSql = "select "
        sSql = sSql & " Max(Datafine) as datafine"
        sSql = sSql & " from "
        sSql = sSql & " donazioniincassi"
        sSql = sSql & " where iddonazionericevuta = " & ValoreNumerico(C_Donazione)
        With rs
            .Open(sSql, cn, ADODB.CursorTypeEnum.adOpenKeyset, ADODB.LockTypeEnum.adLockPessimistic)
            If Not .EOF Then
                ' MAX over no matching collection rows still returns one row, holding null. That
                ' null case is handled here by falling back to donazioniricevute.
                If Not IsNt(.Fields("DataFine").Value) Then
                    F_DataUltima = .Fields("DataFine").Value
                Else
                    ' The recordset must be closed before it can be opened again on the fallback
                    ' query.
                    .Close()
                    sSql = "select "
                    sSql = sSql & " *"
                    sSql = sSql & " from "
                    sSql = sSql & " donazioniricevute"
                    sSql = sSql & " where idautonumber = " & ValoreNumerico(C_Donazione)
                    .Open(sSql, cn, ADODB.CursorTypeEnum.adOpenKeyset, ADODB.LockTypeEnum.adLockPessimistic)
                    ' Both EOF and a null date are checked, so a missing donation or a missing
                    ' date keeps the default Today.
                    If Not .EOF AndAlso Not IsNt(.Fields("DataDonazione").Value) Then
                        F_DataUltima = .Fields("DataDonazione").Value
                    End If
                End If
            Else
                ' This branch runs when the first query returned no rows at all. It repeats the
                ' same fallback lookup on donazioniricevute.
                .Close()
                sSql = "select "
                sSql = sSql & " *"
                sSql = sSql & " from "
                sSql = sSql & " donazioniricevute"
                sSql = sSql & " where idautonumber = " & ValoreNumerico(C_Donazione)
                .Open(sSql, cn, ADODB.CursorTypeEnum.adOpenKeyset, ADODB.LockTypeEnum.adLockPessimistic)
                If Not IsNt(.Fields("DataDonazione").Value) Then
                    F_DataUltima = .Fields("DataDonazione").Value
                End If
            End If
            .Close()
        End With

    End Function
    ''' <summary>
    ''' Returns the highest QuotaOng among the detail rows of the donation linked to the
    ''' received-donation key. It resolves that donation through F_Donazione, as
    ''' F_QuotaControparteDonazione does. Here sSql is declared locally.
    ''' </summary>
    Public Function F_QuotaOngDonazione(ByRef C_Donazione As Object) As Decimal
        F_QuotaOngDonazione = 0
        If IsNt(C_Donazione) Then Exit Function
        Dim rs As New ADODB.Recordset
        Dim sSql As String
        sSql = "select "
        sSql = sSql & " QuotaOng "
        sSql = sSql & " from "
        sSql = sSql & " donazionidettagli"
        sSql = sSql & " where iddonazione = " & F_Donazione(C_Donazione)
        sSql = sSql & " order by QuotaOng desc"
        With rs
            .Open(sSql, cn, ADODB.CursorTypeEnum.adOpenKeyset, ADODB.LockTypeEnum.adLockPessimistic)
            If Not .EOF Then
                If Not IsNt(.Fields("QuotaOng").Value) Then F_QuotaOngDonazione = .Fields("QuotaOng").Value
            End If
            .Close()
        End With

    End Function
    ''' <summary>
    ''' Maps a donazioniricevute idautonumber to its idDonazione column. The quota functions above
    ''' use that value to match donazionidettagli.iddonazione. The result is 0 when no row matches.
    ''' </summary>
    Public Function F_Donazione(ByRef C_Donazione As Object) As Decimal
        F_Donazione = 0
        If IsNt(C_Donazione) Then Exit Function
        Dim rs As New ADODB.Recordset
        sSql = "select "
        sSql = sSql & " * "
        sSql = sSql & " from "
        sSql = sSql & " donazioniricevute "
        sSql = sSql & " where donazioniricevute.idautonumber = " & ValoreNumerico(C_Donazione)
        With rs
            .Open(sSql, cn, ADODB.CursorTypeEnum.adOpenKeyset, ADODB.LockTypeEnum.adLockPessimistic)
            If Not .EOF Then
                F_Donazione = .Fields("idDonazione").Value
            End If
            .Close()
        End With
    End Function

    ''' <summary>
    ''' Returns the idautonumber of the first open donation recorded for the project. When a project
    ''' has several, the choice is left to the database's row order.
    ''' </summary>
    Public Function F_IdDonazioneFromProject(ByRef C_Progetto As Object) As Decimal
        F_IdDonazioneFromProject = 0
        If IsNt(C_Progetto) Then Exit Function
        Dim rs As New ADODB.Recordset
        sSql = "select "
        sSql = sSql & " * "
        sSql = sSql & " from "
        sSql = sSql & " donazioniaperte "
        sSql = sSql & " where idprogetto = " & ValoreNumerico(C_Progetto)
        With rs
            .Open(sSql, cn, ADODB.CursorTypeEnum.adOpenKeyset, ADODB.LockTypeEnum.adLockPessimistic)
            If Not .EOF Then
                F_IdDonazioneFromProject = .Fields("IdAutonumber").Value
            End If
            .Close()
        End With
    End Function
    ''' <summary>
    ''' Returns the Donazione amount stored on the received-donation row with this idautonumber, or
    ''' 0.
    ''' </summary>
    Public Function F_ImportoDonazioneRic(ByRef C_Donazione As Object) As Decimal
        F_ImportoDonazioneRic = 0
        If IsNt(C_Donazione) Then Exit Function
        Dim rsc As New ADODB.Recordset
        With rsc
            .Open("select * from donazioniricevute where idautonumber = " & ValoreNumerico(C_Donazione), cn, ADODB.CursorTypeEnum.adOpenKeyset, ADODB.LockTypeEnum.adLockPessimistic)
            If Not .EOF Then
                F_ImportoDonazioneRic = .Fields("Donazione").Value
            End If
            .Close()
        End With
    End Function
    ''' <summary>
    ''' The argument is compared to donazionidettagli.iddonazione, and the importo of the first
    ''' detail row is returned. Other detail rows of the same donation are not summed.
    ''' </summary>
    Public Function F_ImportoDonazione(ByRef C_Donazione As Object) As Decimal
        F_ImportoDonazione = 0
        If IsNt(C_Donazione) Then Exit Function
        Dim rsc As New ADODB.Recordset
        With rsc
            .Open("select * from donazionidettagli where iddonazione = " & ValoreNumerico(C_Donazione), cn, ADODB.CursorTypeEnum.adOpenKeyset, ADODB.LockTypeEnum.adLockPessimistic)
            If Not .EOF Then
                F_ImportoDonazione = .Fields("importo").Value
            End If
            .Close()
        End With

    End Function
    ''' <summary>
    ''' Returns the idconto column of the open donation whose idautonumber equals the argument, or
    ''' 0.
    ''' </summary>
    Public Function F_ContoProventiSAD(ByRef C_Donazione As Object) As Decimal
        F_ContoProventiSAD = 0
        If IsNt(C_Donazione) Then Exit Function
        Dim rsc As New ADODB.Recordset
        With rsc
            .Open("select * from donazioniaperte where idautonumber = " & ValoreNumerico(C_Donazione), cn, ADODB.CursorTypeEnum.adOpenKeyset, ADODB.LockTypeEnum.adLockPessimistic)
            If Not .EOF Then
                F_ContoProventiSAD = .Fields("idconto").Value
            End If
            .Close()
        End With
    End Function
    ''' <summary>
    ''' Returns the IdAreaBil of the first areabilprogetti row for the project, or 0 when it has
    ''' none.
    ''' </summary>
    Public Function F_IdAreaBil(ByRef C_Progetto As Object) As Double
        F_IdAreaBil = 0
        If IsNt(C_Progetto) Then Exit Function
        Dim rsc As New ADODB.Recordset
        With rsc
            .Open("select * from areabilprogetti where idprogetto = " & ValoreNumerico(C_Progetto), cn, ADODB.CursorTypeEnum.adOpenKeyset, ADODB.LockTypeEnum.adLockPessimistic)
            If Not .EOF Then
                F_IdAreaBil = .Fields("IdAreaBil").Value
            End If
            .Close()
        End With
    End Function
    ''' <summary>
    ''' The argument is compared to AreeBilanci.idareabil, not to a project id. The description is
    ''' returned, with "Unknown" kept when the argument fails IsNt or no area matches.
    ''' </summary>
    Public Function F_Area(ByRef C_Progetto As Object) As String
        F_Area = "Unknown"
        If IsNt(C_Progetto) Then Exit Function
        Dim rs As New ADODB.Recordset
        sSql = "SELECT "
        sSql = sSql & " * from "
        sSql = sSql & " AreeBilanci "
        sSql = sSql & " where idareabil = " & ValoreNumerico(C_Progetto)
        With rs
            .Open(sSql, cn, ADODB.CursorTypeEnum.adOpenKeyset, ADODB.LockTypeEnum.adLockPessimistic)
            If Not .EOF Then
                F_Area = .Fields("descrizione").Value
            End If
            .Close()
        End With
    End Function
    ''' <summary>
    ''' Returns the budget-area description linked to the project through AreaBilProgetti, or a
    ''' single space when there is none.
    ''' </summary>
    Public Function F_AreaBil(ByRef C_Progetto As Object) As String
        F_AreaBil = " "
        If IsNt(C_Progetto) Then Exit Function
        Dim rs As New ADODB.Recordset
        sSql = "SELECT     progetti.TitoloBreve, AreeBilanci.Descrizione"
        sSql = sSql & " FROM         progetti INNER JOIN"
        sSql = sSql & " AreaBilProgetti ON progetti.ID = AreaBilProgetti.Idprogetto INNER JOIN"
        sSql = sSql & " AreeBilanci ON AreaBilProgetti.IdAreaBil = AreeBilanci.IdAreaBil"
        sSql = sSql & " where idprogetto = " & ValoreNumerico(C_Progetto)
        ' Grouping on title and description removes duplicate pairs produced by the joins. When a
        ' project belongs to several areas, only the first description is returned.
        sSql = sSql & " GROUP BY progetti.TitoloBreve, AreeBilanci.Descrizione"

        With rs
            .Open(sSql, cn, ADODB.CursorTypeEnum.adOpenKeyset, ADODB.LockTypeEnum.adLockPessimistic)
            If Not .EOF Then
                F_AreaBil = .Fields("descrizione").Value
            End If
            .Close()
        End With
    End Function
    ''' <summary>
    ''' Loads into ArraySediStati the idsede of every site in elencosedi whose idstato equals
    ''' id_stato.
    ''' </summary>
    Public Sub CaricaArraySediStato()
        ' The array is reset to one element holding 1. That element survives when id_stato fails
        ' IsNt or no site matches; otherwise the first site overwrites it.
        ReDim ArraySediStati(0)
        ArraySediStati(0) = 1
        i = 0
        If IsNt(id_stato) Then Exit Sub
        Dim rsc As New ADODB.Recordset
        With rsc
            .Open("select * from elencosedi where idstato = " & ValoreNumerico(id_stato), cn, ADODB.CursorTypeEnum.adOpenKeyset, ADODB.LockTypeEnum.adLockPessimistic)

            Do While Not .EOF
                ' NumArrS ends as the last index filled. For example, sites 4, 7 and 9 give
                ' ArraySediStati = {4, 7, 9}, NumArrS = 2 and i = 3. With no sites, NumArrS is not
                ' assigned here.
                NumArrS = i
                ' ReDim Preserve grows the array by one element per row while keeping the entries
                ' already stored.
                ReDim Preserve ArraySediStati(i)
                ArraySediStati(i) = .Fields("idsede").Value
                i = i + 1
                .MoveNext()
            Loop
            .Close()
        End With
    End Sub
    ''' <summary>
    ''' Returns the idDonazione of the received donation with this idautonumber, the same lookup as
    ''' F_Donazione but as a Double and built in sqll.
    ''' </summary>
    Public Function F_IdDonazione(ByRef id As Object) As Double
        F_IdDonazione = 0
        If IsNt(id) Then Exit Function
        Dim rs As New ADODB.Recordset
        sqll = "select * from donazioniricevute where idautonumber = " & ValoreNumerico(id)
        With rs
            .Open(sqll, cn, ADODB.CursorTypeEnum.adOpenKeyset, ADODB.LockTypeEnum.adLockPessimistic)
            If Not .EOF Then
                F_IdDonazione = .Fields("idDonazione").Value
            End If
            .Close()
        End With
    End Function
    ''' <summary>
    ''' Reads IdBeneficiario from donazioniaperte, the open donations. F_IdBeneficiarioDR reads the
    ''' same column from donazioniricevute.
    ''' </summary>
    Public Function F_IdBeneficiario(ByRef id As Object) As Double
        F_IdBeneficiario = 0
        If IsNt(id) Then Exit Function
        Dim rs As New ADODB.Recordset
        sqll = "select * from donazioniaperte where idautonumber = " & ValoreNumerico(id)
        With rs
            .Open(sqll, cn, ADODB.CursorTypeEnum.adOpenKeyset, ADODB.LockTypeEnum.adLockPessimistic)
            If Not .EOF Then
                F_IdBeneficiario = .Fields("IdBeneficiario").Value
            End If
            .Close()
        End With
    End Function
    ''' <summary>
    ''' Returns the IdBeneficiario of the received donation with this idautonumber, or 0.
    ''' </summary>
    Public Function F_IdBeneficiarioDR(ByRef id As Object) As Double
        F_IdBeneficiarioDR = 0
        If IsNt(id) Then Exit Function
        Dim rs As New ADODB.Recordset
        sqll = "select * from donazioniricevute where idautonumber = " & ValoreNumerico(id)
        With rs
            .Open(sqll, cn, ADODB.CursorTypeEnum.adOpenKeyset, ADODB.LockTypeEnum.adLockPessimistic)
            If Not .EOF Then
                F_IdBeneficiarioDR = .Fields("IdBeneficiario").Value
            End If
            .Close()
        End With
    End Function
    ''' <summary>
    ''' Returns the idautonumber of a received donation matching both the donor contact and the
    ''' beneficiary. It returns 0 when either argument fails IsNt or no row matches. With several
    ''' matches, only the first row is used.
    ''' </summary>
    Public Function F_IdDonazioneRicevuta(ByRef idDonatore As Object, ByRef IdBeneficiario As Object) As Double
        F_IdDonazioneRicevuta = 0
        If IsNt(idDonatore) Then Exit Function
        If IsNt(IdBeneficiario) Then Exit Function
        Dim rs As New ADODB.Recordset
        sqll = "select * from donazioniricevute where idcontatto = " & ValoreNumerico(idDonatore) & " and idbeneficiario = " & ValoreNumerico(IdBeneficiario)
        With rs
            .Open(sqll, cn, ADODB.CursorTypeEnum.adOpenKeyset, ADODB.LockTypeEnum.adLockPessimistic)
            If Not .EOF Then
                F_IdDonazioneRicevuta = .Fields("IdAutonumber").Value
            End If
            .Close()
        End With
    End Function

End Module
