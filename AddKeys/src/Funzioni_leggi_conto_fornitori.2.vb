' Looks up single values about projects, open donations (donazioniaperte), their detail rows
' (donazionidettagli), received donations and their collections, and fills a list of sedi for a
' state. Each function opens a fresh keyset Recordset on cn, reads a column from the first row
' returned and then closes the Recordset. When IsNt is true for the key, or no usable row comes
' back, the preset default stays: 0, Today, "Unknown" or a single space. Numeric keys go through
' Val. F_Donazione turns a received-donation id into the idDonazione that the two quota functions
' use to filter donazionidettagli. Several functions build their SQL in the shared Ssql variable,
' so each of those calls overwrites it.
Imports ADODB
Imports ADODB.CursorTypeEnum
Imports ADODB.LockTypeEnum
Partial Module Funzioni_leggi_conto_fornitori

    ''' <summary>
    ''' Returns the first idReferente above zero among the project's open donations. GROUP BY only
    ''' collapses duplicates, so with two different referents the one returned depends on the row
    ''' order the database yields; with none the result is 0.
    ''' </summary>
    Function F_idReferente(ByRef C_Progetto) As Double
        'il referente commerciale a cui è stato assegnato un progetto in particolare
        F_idReferente = 0

        If IsNt(C_Progetto) Then Exit Function
        Dim rs As Recordset
        rs = New Recordset
        ' Val keeps only the leading number of the key, so "12abc" queries project 12 and a
        ' non-numeric key queries project 0.
        rs.Open("select idReferente from donazioniaperte where idReferente > 0 and idprogetto = " & Val(C_Progetto) & " group by idReferente", cn, adOpenKeyset, adLockPessimistic)
        If Not rs.EOF Then
            If Not IsNt(rs.Fields("idReferente").Value) Then F_idReferente = rs.Fields("idReferente").Value
        End If
        rs.Close()
        rs = Nothing
    End Function
    ''' <summary>
    ''' Uses the same pattern as F_idReferente, on idCorrispondente. Zero and negative ids are
    ''' filtered out in SQL, so 0 means none was found or the key was empty.
    ''' </summary>
    Function F_idCorrispondente(ByRef C_Progetto) As Double
        'il corrispondente a cui è stato assegnato un progetto in particolare
        F_idCorrispondente = 0

        If IsNt(C_Progetto) Then Exit Function
        Dim rs As Recordset
        rs = New Recordset
        rs.Open("select idCorrispondente from donazioniaperte where idcorrispondente > 0 and idprogetto = " & Val(C_Progetto) & " group by idcorrispondente", cn, adOpenKeyset, adLockPessimistic)
        If Not rs.EOF Then
            If Not IsNt(rs.Fields("IdCorrispondente").Value) Then F_idCorrispondente = rs.Fields("IdCorrispondente").Value
        End If
        rs.Close()
        rs = Nothing
    End Function
    ''' <summary>
    ''' Returns the idConto set on the project's open donations, or the first distinct positive
    ''' value when several exist.
    ''' </summary>
    Function F_idProventiSad(ByRef C_Progetto) As Double
        F_idProventiSad = 0

        If IsNt(C_Progetto) Then Exit Function
        Dim rs As Recordset
        rs = New Recordset
        rs.Open("select idConto from donazioniaperte where idConto > 0 and idprogetto = " & Val(C_Progetto) & " group by idConto", cn, adOpenKeyset, adLockPessimistic)
        If Not rs.EOF Then
            If Not IsNt(rs.Fields("idconto").Value) Then F_idProventiSad = rs.Fields("idconto").Value
        End If
        rs.Close()
        rs = Nothing
    End Function
    ''' <summary>
    ''' Does the same lookup on idContoSad of the project's open donations.
    ''' </summary>
    Function F_idOneriSad(ByRef C_Progetto) As Double
        F_idOneriSad = 0

        If IsNt(C_Progetto) Then Exit Function
        Dim rs As Recordset
        rs = New Recordset
        rs.Open("select idContoSad from donazioniaperte where idContoSad > 0 and idprogetto = " & Val(C_Progetto) & " group by idContoSad", cn, adOpenKeyset, adLockPessimistic)
        If Not rs.EOF Then
            If Not IsNt(rs.Fields("idcontosad").Value) Then F_idOneriSad = rs.Fields("idcontosad").Value
        End If
        rs.Close()
        rs = Nothing
    End Function
    ''' <summary>
    ''' MAX without GROUP BY yields exactly one row, so EOF is not the empty case here. With no
    ''' detail rows that row holds NULL, and the IsNt check then keeps the default 0. For example,
    ''' quotas 100 and 250 on the project's details give 250.
    ''' </summary>
    Function F_maxQuotaOngSad(ByRef C_Progetto) As Double
        F_maxQuotaOngSad = 0

        If IsNt(C_Progetto) Then Exit Function
        Dim rs As Recordset
        Dim Query As String
        rs = New Recordset
        Query = "select max(Quotaong) as importo from donazioniaperte "
        Query = Query & " inner join donazionidettagli on donazioniaperte.idautonumber = donazionidettagli.iddonazione"
        Query = Query & " where donazioniaperte.idprogetto = " & Val(C_Progetto)
        rs.Open(Query, cn, adOpenKeyset, adLockPessimistic)
        If Not rs.EOF Then
            If Not IsNt(rs.Fields("importo").Value) Then F_maxQuotaOngSad = rs.Fields("importo").Value
        End If
        rs.Close()
        rs = Nothing
    End Function
    ''' <summary>
    ''' Returns the highest QuotaControparte over all detail rows of all the project's open
    ''' donations, or 0 when there are none.
    ''' </summary>
    Function F_maxQuotaPartnerSad(ByRef C_Progetto) As Double
        F_maxQuotaPartnerSad = 0

        If IsNt(C_Progetto) Then Exit Function
        Dim rs As Recordset
        Dim Query As String
        rs = New Recordset
        Query = "select max(QuotaControparte) as importo from donazioniaperte "
        Query = Query & " inner join donazionidettagli on donazioniaperte.idautonumber = donazionidettagli.iddonazione"
        Query = Query & " where donazioniaperte.idprogetto = " & Val(C_Progetto)
        rs.Open(Query, cn, adOpenKeyset, adLockPessimistic)
        If Not rs.EOF Then
            If Not IsNt(rs.Fields("importo").Value) Then F_maxQuotaPartnerSad = rs.Fields("importo").Value
        End If
        rs.Close()
        rs = Nothing
    End Function
    ''' <summary>
    ''' Returns the highest detail Importo for the project. Because of the inner join, open
    ''' donations without detail rows add nothing to the maximum.
    ''' </summary>
    Function F_MaxImportoSad(ByRef C_Progetto) As Double
        F_MaxImportoSad = 0

        If IsNt(C_Progetto) Then Exit Function
        Dim rs As Recordset
        Dim Query As String
        rs = New Recordset
        Query = "select max(Importo) as importo from donazioniaperte "
        Query = Query & " inner join donazionidettagli on donazioniaperte.idautonumber = donazionidettagli.iddonazione"
        Query = Query & " where donazioniaperte.idprogetto = " & Val(C_Progetto)
        rs.Open(Query, cn, adOpenKeyset, adLockPessimistic)
        If Not rs.EOF Then
            If Not IsNt(rs.Fields("importo").Value) Then F_MaxImportoSad = rs.Fields("importo").Value
        End If
        rs.Close()
        rs = Nothing
    End Function
    ''' <summary>
    ''' Returns the ID of the first project whose TitoloBreve contains the text anywhere, because of
    ''' the % on both sides. Several matches give whichever row comes first; none gives 0.
    ''' </summary>
    Function F_IdTitoloBreve(Testo As String) As Long
        F_IdTitoloBreve = 0
        If IsNt(Testo) Then Exit Function
        Dim rs As Recordset
        Dim Query As String
        rs = New Recordset
        Query = "SELECT ID from Progetti "
        Query = Query & " where "
        ' The text goes through Controlla_Likestringa before it is placed between the quotes, so
        ' any change to the quoting must keep that call.
        Query = Query & " TitoloBreve like  '%" & Controlla_Likestringa(Testo) & "%'"
        rs.Open(Query, cn, adOpenKeyset, adLockPessimistic)
        If Not rs.EOF Then F_IdTitoloBreve = rs.Fields("id").Value
        rs.Close()
        rs = Nothing
    End Function

    ''' <summary>
    ''' Does the same lookup as F_idOneriSad, but on idContoPartner.
    ''' </summary>
    Function F_idOneriPartner(ByRef C_Progetto) As Double
        F_idOneriPartner = 0

        If IsNt(C_Progetto) Then Exit Function
        Dim rs As Recordset
        rs = New Recordset
        rs.Open("select idContoPartner from donazioniaperte where idContoPartner > 0 and idprogetto = " & Val(C_Progetto) & " group by idContoPartner", cn, adOpenKeyset, adLockPessimistic)
        If Not rs.EOF Then
            If Not IsNt(rs.Fields("idcontopartner").Value) Then F_idOneriPartner = rs.Fields("idcontopartner").Value
        End If
        rs.Close()
        rs = Nothing
    End Function
    ''' <summary>
    ''' Takes an open donation id (idautonumber) and returns the highest idcontroparte among its
    ''' detail rows. The descending order puts that value first, and only the first row is read.
    ''' </summary>
    Function F_idPartner(ByRef C_Donazione) As Decimal
        'il Partnter a cui è stato assegnato una donazione in particolare
        F_idPartner = 0

        If IsNt(C_Donazione) Then Exit Function
        Dim rs As Recordset
        rs = New Recordset
        Ssql = "select "
        Ssql = Ssql & " idcontroparte "
        Ssql = Ssql & " from "
        Ssql = Ssql & " donazioniaperte inner join donazionidettagli on "
        Ssql = Ssql & " donazioniaperte.idautonumber = donazionidettagli.iddonazione"
        Ssql = Ssql & " where donazioniaperte.idautonumber = " & Val(C_Donazione) & " order by idcontroparte desc"
        rs.Open(Ssql, cn, adOpenKeyset, adLockPessimistic)
        If Not rs.EOF Then
            If Not IsNt(rs.Fields("idcontroparte").Value) Then F_idPartner = rs.Fields("idcontroparte").Value
        End If
        rs.Close()
        rs = Nothing
    End Function
    ''' <summary>
    ''' Here the key is a received-donation id. F_Donazione maps it to its idDonazione, and the
    ''' descending order makes the first row the largest QuotaControparte; for example, quotas 30
    ''' and 80 give 80.
    ''' </summary>
    Function F_QuotaControparteDonazione(ByRef C_Donazione) As Decimal
        F_QuotaControparteDonazione = 0

        If IsNt(C_Donazione) Then Exit Function
        Dim rs As Recordset
        rs = New Recordset
        Ssql = "select "
        Ssql = Ssql & " QuotaControparte "
        Ssql = Ssql & " from "
        Ssql = Ssql & " donazionidettagli"
        ' F_Donazione also assigns Ssql. The left operand is read before the call, so the text
        ' built so far survives; a separate statement that read Ssql after the call would see the
        ' other query instead.
        Ssql = Ssql & " where iddonazione = " & F_Donazione(C_Donazione)
        Ssql = Ssql & " order by QuotaControparte desc"
        rs.Open(Ssql, cn, adOpenKeyset, adLockPessimistic)
        If Not rs.EOF Then
            If Not IsNt(rs.Fields("quotacontroparte").Value) Then F_QuotaControparteDonazione = rs.Fields("quotacontroparte").Value
        End If
        rs.Close()
        rs = Nothing
    End Function
    ''' <summary>
    ''' Returns the latest Datafine among the collections of a received donation. It falls back to
    ''' the donation's DataDonazione when no collection date is found, and to Today when neither
    ''' exists or the key is empty.
    ''' </summary>
    Function F_DataUltima(ByRef C_Donazione) As Date
        F_DataUltima = Today

        If IsNt(C_Donazione) Then Exit Function
        Dim rs As Recordset
        rs = New Recordset
        Ssql = "select "
        Ssql = Ssql & " Max(Datafine) as datafine"
        Ssql = Ssql & " from "
        Ssql = Ssql & " donazioniincassi"
        Ssql = Ssql & " where iddonazionericevuta = " & Val(C_Donazione)
        rs.Open(Ssql, cn, adOpenKeyset, adLockPessimistic)
        If Not rs.EOF Then
            ' MAX returns one row holding NULL when no collection matches, so a received donation
            ' without collections reaches the fallback through this branch.
            If Not IsNt(rs.Fields("DataFine").Value) Then
                F_DataUltima = rs.Fields("DataFine").Value
            Else
                ' The Recordset must be closed before Open can be called on it again for the
                ' second query.
                rs.Close()
                Ssql = "select "
                Ssql = Ssql & " *"
                Ssql = Ssql & " from "
                Ssql = Ssql & " donazioniricevute"
                Ssql = Ssql & " where idautonumber = " & Val(C_Donazione)
                rs.Open(Ssql, cn, adOpenKeyset, adLockPessimistic)
                If Not rs.EOF AndAlso Not IsNt(rs.Fields("DataDonazione").Value) Then F_DataUltima = rs.Fields("DataDonazione").Value
            End If
        Else
            rs.Close()
            Ssql = "select "
            Ssql = Ssql & " *"
            Ssql = Ssql & " from "
            Ssql = Ssql & " donazioniricevute"
            Ssql = Ssql & " where idautonumber = " & Val(C_Donazione)
            rs.Open(Ssql, cn, adOpenKeyset, adLockPessimistic)
            If Not rs.EOF AndAlso Not IsNt(rs.Fields("DataDonazione").Value) Then F_DataUltima = rs.Fields("DataDonazione").Value
        End If
        rs.Close()
        rs = Nothing
    End Function
    ''' <summary>
    ''' Works like F_QuotaControparteDonazione but on QuotaOng. It builds its SQL in a local
    ''' variable, so the F_Donazione call inside cannot disturb it.
    ''' </summary>
    Function F_QuotaOngDonazione(ByRef C_Donazione) As Decimal
        F_QuotaOngDonazione = 0

        If IsNt(C_Donazione) Then Exit Function
        Dim rs As Recordset
        Dim Query As String
        rs = New Recordset
        Query = "select "
        Query = Query & " QuotaOng "
        Query = Query & " from "
        Query = Query & " donazionidettagli"
        Query = Query & " where iddonazione = " & F_Donazione(C_Donazione)
        Query = Query & " order by QuotaOng desc"
        rs.Open(Query, cn, adOpenKeyset, adLockPessimistic)
        If Not rs.EOF Then
            If Not IsNt(rs.Fields("QuotaOng").Value) Then F_QuotaOngDonazione = rs.Fields("QuotaOng").Value
        End If
        rs.Close()
        rs = Nothing
    End Function

    ''' <summary>
    ''' Maps a received donation (donazioniricevute.idautonumber) to the value of its idDonazione
    ''' column, or 0 when the row does not exist. The quota functions filter
    ''' donazionidettagli.iddonazione on this result, so a missing row makes them query iddonazione
    ''' = 0.
    ''' </summary>
    Function F_Donazione(ByRef C_Donazione) As Decimal
        F_Donazione = 0

        If IsNt(C_Donazione) Then Exit Function
        Dim rs As Recordset
        rs = New Recordset
        Ssql = "select "
        Ssql = Ssql & " * "
        Ssql = Ssql & " from "
        Ssql = Ssql & " donazioniricevute "
        Ssql = Ssql & " where donazioniricevute.idautonumber = " & Val(C_Donazione)
        rs.Open(Ssql, cn, adOpenKeyset, adLockPessimistic)
        If Not rs.EOF Then F_Donazione = rs.Fields("idDonazione").Value
        rs.Close()
        rs = Nothing
    End Function
    ''' <summary>
    ''' Returns the idautonumber of the project's open donation. When a project has several open
    ''' donations, whichever row comes first is used.
    ''' </summary>
    Function F_IdDonazioneFromProject(ByRef C_Progetto) As Decimal
        F_IdDonazioneFromProject = 0

        If IsNt(C_Progetto) Then Exit Function
        Dim rs As Recordset
        rs = New Recordset
        Ssql = "select "
        Ssql = Ssql & " * "
        Ssql = Ssql & " from "
        Ssql = Ssql & " donazioniaperte "
        Ssql = Ssql & " where idprogetto = " & Val(C_Progetto)
        rs.Open(Ssql, cn, adOpenKeyset, adLockPessimistic)
        If Not rs.EOF Then F_IdDonazioneFromProject = rs.Fields("IdAutonumber").Value
        rs.Close()
        rs = Nothing
    End Function
    ''' <summary>
    ''' Returns the amount in the Donazione column of the received donation with that idautonumber.
    ''' </summary>
    Function F_ImportoDonazioneRic(ByRef C_Donazione) As Decimal
        F_ImportoDonazioneRic = 0

        If IsNt(C_Donazione) Then Exit Function
        Dim rs As Recordset
        rs = New Recordset
        rs.Open("select * from donazioniricevute where idautonumber = " & Val(C_Donazione), cn, adOpenKeyset, adLockPessimistic)
        If Not rs.EOF Then F_ImportoDonazioneRic = rs.Fields("Donazione").Value
        rs.Close()
        rs = Nothing
    End Function
    ''' <summary>
    ''' Unlike the quota functions, this uses the key directly as donazionidettagli.iddonazione. It
    ''' returns the importo of the first detail row, with no ordering.
    ''' </summary>
    Function F_ImportoDonazione(ByRef C_Donazione) As Decimal
        F_ImportoDonazione = 0

        If IsNt(C_Donazione) Then Exit Function
        Dim rs As Recordset
        rs = New Recordset
        rs.Open("select * from donazionidettagli where iddonazione = " & Val(C_Donazione), cn, adOpenKeyset, adLockPessimistic)
        If Not rs.EOF Then F_ImportoDonazione = rs.Fields("importo").Value
        rs.Close()
        rs = Nothing
    End Function
    ''' <summary>
    ''' Reads idconto from the open donation with that idautonumber, whereas F_idProventiSad reaches
    ''' the same column through the project.
    ''' </summary>
    Function F_ContoProventiSAD(ByRef C_Donazione) As Decimal
        ' VB names are case-insensitive, so this presets the same return value as
        ' F_ContoProventiSAD.
        F_ContoProventiSad = 0

        If IsNt(C_Donazione) Then Exit Function
        Dim rs As Recordset
        rs = New Recordset
        rs.Open("select * from donazioniaperte where idautonumber = " & Val(C_Donazione), cn, adOpenKeyset, adLockPessimistic)
        If Not rs.EOF Then F_ContoProventiSAD = rs.Fields("idconto").Value
        rs.Close()
        rs = Nothing
    End Function
    ''' <summary>
    ''' Returns the area id linked to the project in areabilprogetti, or the first one if the
    ''' project has several.
    ''' </summary>
    Function F_IdAreaBil(ByRef C_Progetto) As Double
        F_IdAreaBil = 0

        If IsNt(C_Progetto) Then Exit Function
        Dim rs As Recordset
        rs = New Recordset
        rs.Open("select * from areabilprogetti where idprogetto = " & Val(C_Progetto), cn, adOpenKeyset, adLockPessimistic)
        If Not rs.EOF Then F_IdAreaBil = rs.Fields("IdAreaBil").Value
        rs.Close()
        rs = Nothing
    End Function

    ''' <summary>
    ''' Despite the parameter name, the value is matched against AreeBilanci.idareabil, so this
    ''' takes an area id such as the one F_IdAreaBil returns. It returns "Unknown" when no area
    ''' matches.
    ''' </summary>
    Function F_Area(ByRef C_Progetto) As String
        F_Area = "Unknown"

        If IsNt(C_Progetto) Then Exit Function
        Dim rs As Recordset
        rs = New Recordset
        Ssql = "SELECT "
        Ssql = Ssql & " * from "
        Ssql = Ssql & " AreeBilanci "
        Ssql = Ssql & " where idareabil = " & Val(C_Progetto)
        rs.Open(Ssql, cn, adOpenKeyset, adLockPessimistic)
        If Not rs.EOF Then F_Area = rs.Fields("descrizione").Value
        rs.Close()
        rs = Nothing
    End Function
    ''' <summary>
    ''' Goes from project to area description in one query by joining through AreaBilProgetti. The
    ''' GROUP BY removes duplicate title and description pairs, and the first description is
    ''' returned, or a single space when there is none.
    ''' </summary>
    Function F_AreaBil(ByRef C_Progetto) As String
        F_AreaBil = " "

        If IsNt(C_Progetto) Then Exit Function
        Dim rs As Recordset
        rs = New Recordset
        Ssql = "SELECT     progetti.TitoloBreve, AreeBilanci.Descrizione"
        Ssql = Ssql & " FROM         progetti INNER JOIN"
        Ssql = Ssql & " AreaBilProgetti ON progetti.ID = AreaBilProgetti.Idprogetto INNER JOIN"
        Ssql = Ssql & " AreeBilanci ON AreaBilProgetti.IdAreaBil = AreeBilanci.IdAreaBil"
        Ssql = Ssql & " where idprogetto = " & Val(C_Progetto)
        Ssql = Ssql & " GROUP BY progetti.TitoloBreve, AreeBilanci.Descrizione"
        rs.Open(Ssql, cn, adOpenKeyset, adLockPessimistic)
        If Not rs.EOF Then F_AreaBil = rs.Fields("descrizione").Value
        rs.Close()
        rs = Nothing
    End Function

    ''' <summary>
    ''' Fills ArraySediStati with the idsede of every elencosedi row whose idstato equals Id_Stato,
    ''' in the order the rows are returned. The array is first reset to one element holding 1, which
    ''' stays when Id_Stato is empty or no sede matches; otherwise the first row overwrites it. For
    ''' example, sedi 4, 7 and 9 give {4, 7, 9}, with NumArrS 2 and i 3.
    ''' </summary>
    Sub CaricaArraySediStato()
        ReDim ArraySediStati(0)
        ArraySediStati(0) = 1
        ' i is reset here and counts the rows read. NumArrS is only assigned inside the loop, so
        ' with no rows it keeps the value from an earlier call.
        i = 0
        If IsNt(Id_Stato) Then Exit Sub
        Dim rs As Recordset
        rs = New Recordset
        rs.Open("select * from elencosedi where idstato = " & Id_Stato, cn, adOpenKeyset, adLockPessimistic)
        Do While Not rs.EOF

            NumArrS = i
            ' Growing the array by one with Preserve on each row keeps the ids already stored, and
            ' NumArrS holds the last valid index.
            ReDim Preserve ArraySediStati(NumArrS)
            ArraySediStati(NumArrS) = rs.Fields("idsede").Value
            i = i + 1
            rs.MoveNext()
        Loop
        rs.Close()
        rs = Nothing
    End Sub

End Module
