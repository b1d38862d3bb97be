''' <summary>
''' Rewrites the connection strings of the linked tables in the Access database at Percorso_db,
''' through ADOX over an ACE OLEDB connection, so they point at the Npw_server ODBC source with
''' database Nome_Db and the user and password from ApriDbSede. RefreshLinks relinks every link or
''' pass-through table except a fixed list of names and any whose string contains npw_temp. It then
''' runs RefreshLinksPersonalizzate to do the same, without the name list, for
''' Npw_personalizzate.mdb in NomeFolderTemp. RefreshLinksNew applies the same filters with a
''' shorter string, and RefreshLinksTable relinks one named table. All of them use FormRefreshLinks
''' as a progress window and overwrite the shared ApriDbSede.Stringa as they go; only
''' RefreshLinksTable passes table errors back to its caller.
''' </summary>
Module CollegaTabelleLinked

    Public Sub RefreshLinksNew()
        ' Exits without any message when the database name or path fails IsNt, or when Dir finds
        ' no file at the path.
        If IsNt(Nome_Db) = True Then Exit Sub
        If IsNt(Percorso_db) = True Then Exit Sub
        If IsNt(Percorso_db) = True Then Exit Sub
        If Dir(Percorso_db) = "" Then
            Exit Sub
        End If

        Dim cat As New ADOX.Catalog
        Dim tbl As ADOX.Table
        Dim Esistente As String

        Esistente = Percorso_db

        Dim conn As ADODB.Connection
        conn = New ADODB.Connection
        conn.ConnectionString = "Provider=Microsoft.ACE.OLEDB.12.0;Data Source=" & Percorso_db

        conn.Open()
        FormRefreshLinks.Show()
        FormRefreshLinks.Refresh()
        On Error Resume Next

        cat.ActiveConnection = conn

        ' Stringa keeps this value after the loop if no link table is processed; otherwise it
        ' holds the last connection string read or written.
        ApriDbSede.Stringa = "Npw_server"

        ' From here any error jumps to ERRORE, which shows it and resumes at the next statement,
        ' so a failure on one table never stops the loop.
        On Error GoTo ERRORE
        ' Closes the progress form before this early exit, because the close at the end of the
        ' routine would be skipped.
        If IsNt(cat.Tables.Count) = True Then FormRefreshLinks.Close() : Exit Sub
        cat.Tables.Refresh()



        For Each tbl In cat.Tables

            Dim oTbl = tbl
            ' Only link and pass-through tables are processed, so local tables are not touched and
            ' do not reach the property refresh.
            If oTbl.Type = "LINK" Or tbl.Type = "PASS-THROUGH" Then

                ' Names are lowercased before comparison. A table on this list keeps its current
                ' link and only gets the property refresh at PROSSIMO.
                If LCase(oTbl.Name) = "dbo_fattura" Then GoTo PROSSIMO

                If LCase(oTbl.Name) = "dbo_TotaliIva" Then GoTo PROSSIMO
                If LCase(oTbl.Name) = "dbo_stampabolla" Then GoTo PROSSIMO

                If LCase(oTbl.Name) = "dbo_chiusura" Then GoTo PROSSIMO

                If LCase(oTbl.Name) = "dbo_utile" Then GoTo PROSSIMO
                If LCase(oTbl.Name) = "dbo_stampabolla" Then GoTo PROSSIMO
                If LCase(oTbl.Name) = "dbo_fattura" Then GoTo PROSSIMO

                If LCase(oTbl.Name) = "dbo_ordine" Then GoTo PROSSIMO
                If LCase(oTbl.Name) = "dbo_piedeordine" Then GoTo PROSSIMO

                If LCase(oTbl.Name) = "dbo_bolla" Then GoTo PROSSIMO
                If LCase(oTbl.Name) = "dbo_offerta" Then GoTo PROSSIMO

                If LCase(oTbl.Name) = "dbo_piedebolla" Then GoTo PROSSIMO
                If LCase(oTbl.Name) = "dbo_totaliiva" Then GoTo PROSSIMO
                If LCase(oTbl.Name) = "dbo_scadenzefattura" Then GoTo PROSSIMO
                If LCase(oTbl.Name) = "dbo_piedefattura" Then GoTo PROSSIMO
                If LCase(oTbl.Name) = "dbo_stampabolla" Then GoTo PROSSIMO

                If LCase(oTbl.Name) = "dbo_fattura" Then GoTo PROSSIMO
                If LCase(oTbl.Name) = "dbo_TotaliIva" Then GoTo PROSSIMO
                If LCase(oTbl.Name) = "dbo_stampabolla" Then GoTo PROSSIMO

                If LCase(oTbl.Name) = "dbo_chiusura" Then GoTo PROSSIMO

                If LCase(oTbl.Name) = "dbo_utile" Then GoTo PROSSIMO
                If LCase(oTbl.Name) = "dbo_stampabolla" Then GoTo PROSSIMO
                If LCase(oTbl.Name) = "dbo_fattura" Then GoTo PROSSIMO

                If LCase(oTbl.Name) = "dbo_ordine" Then GoTo PROSSIMO
                If LCase(oTbl.Name) = "dbo_piedeordine" Then GoTo PROSSIMO

                If LCase(oTbl.Name) = "dbo_bolla" Then GoTo PROSSIMO

                If LCase(oTbl.Name) = "dbo_piedebolla" Then GoTo PROSSIMO
                If LCase(oTbl.Name) = "dbo_totaliiva" Then GoTo PROSSIMO
                If LCase(oTbl.Name) = "dbo_scadenzefattura" Then GoTo PROSSIMO
                If LCase(oTbl.Name) = "dbo_piedefattura" Then GoTo PROSSIMO
                If LCase(oTbl.Name) = "dbo_stampabolla" Then GoTo PROSSIMO

                If LCase(oTbl.Name) = "dbo_offerta" Then GoTo PROSSIMO
                If LCase(oTbl.Name) = "dbo_piedeofferta" Then GoTo PROSSIMO

                ' Reads the table's current connection string from property index 5. A link whose
                ' string contains npw_temp in any letter case matches the Like pattern and is left
                ' unchanged.
                ApriDbSede.Stringa = oTbl.Properties(5).Value
                If LCase(ApriDbSede.Stringa) Like "*npw_temp*" Then GoTo PROSSIMO

                ' With Nome_Db = "Archivio" this stores
                ' "ODBC;DATABASE=Archivio;UID=<uid>;PWD=<pwd>;DSN=Npw_server", using whatever
                ' Leggi_UID and Leggi_PWD return.
                oTbl.Properties(5).Value = "ODBC" & ";DATABASE=" & Nome_Db & ";UID=" & ApriDbSede.Leggi_UID() &
                ";PWD=" & ApriDbSede.Leggi_PWD() & ";DSN=Npw_server"

                ApriDbSede.Stringa = oTbl.Properties(5).Value

PROSSIMO:
                ' Runs for skipped and relinked tables alike, reloading the table's properties
                ' after any change.
                oTbl.Properties.Refresh()
            End If

        Next

        cat = Nothing
        conn.Close()

        FormRefreshLinks.Close()

        Exit Sub
ERRORE:
        ' Shows the error for the failing table and continues with the statement after the one
        ' that failed.
        MsgBox(Err.Description)
        Resume Next

    End Sub

    ''' <summary>
    ''' Relinks only the table whose name equals NomeTab, ignoring letter case, so "Dbo_Clienti"
    ''' matches "dbo_clienti". There is no type filter, no exclusion list and no npw_temp check.
    ''' </summary>
    Public Sub RefreshLinksTable(ByVal NomeTab As String)

        If IsNt(Nome_Db) = True Then Exit Sub
        If IsNt(Percorso_db) = True Then Exit Sub
        If Dir(Percorso_db) = "" Then
            Exit Sub
        End If

        FormRefreshLinks.Show()
        FormRefreshLinks.Refresh()

        Dim cat As New ADOX.Catalog
        Dim tbl As ADOX.Table
        Dim Esistente As String

        Esistente = Percorso_db

        Dim conn As ADODB.Connection
        conn = New ADODB.Connection

        conn.ConnectionString = "Provider=Microsoft.ACE.OLEDB.12.0;Data Source=" & Percorso_db & ";Persist Security Info=True"
        conn.Open()
        On Error Resume Next

        cat.ActiveConnection = conn

        ApriDbSede.Stringa = "Npw_server"
        On Error GoTo ERRORE
        If IsNt(cat.Tables.Count) = True Then FormRefreshLinks.Close() : Exit Sub
        cat.Tables.Refresh()

        For Each tbl In cat.Tables

            Dim oTbl = tbl
            ' The loop keeps going after a match, so every table with that name, compared
            ' case-insensitively, gets the new string.
            If LCase(oTbl.Name) = LCase(NomeTab) Then
                oTbl.Properties(5).Value = "ODBC" & ";DATABASE=" & Nome_Db & ";UID=" & ApriDbSede.Leggi_UID() &
                ";PWD=" & ApriDbSede.Leggi_PWD() & ";DSN=Npw_server"
                ApriDbSede.Stringa = oTbl.Properties(5).Value
                oTbl.Properties.Refresh()



                ' Shows the relinked table's name on the progress form.
                FormRefreshLinks.Label2.Text = oTbl.Name
                FormRefreshLinks.Refresh()


            End If

        Next

        cat = Nothing
        conn.Close()

        FormRefreshLinks.Close()

        Exit Sub
ERRORE:
        FormRefreshLinks.Close()
        ' Closes the form first, because it would otherwise stay open, then raises the error again
        ' with its original number, source and description so the caller receives it.
        Err.Raise(Err.Number, Err.Source, Err.Description)

    End Sub

    ''' <summary>
    ''' Behaves like RefreshLinksNew but reports each failed guard with a message box. It builds a
    ''' longer ODBC string that includes Trusted_Connection and APP, and relinks the personalised
    ''' database afterwards.
    ''' </summary>
    Public Sub RefreshLinks()
        If IsNt(Nome_Db) = True Then
            MsgBox("Nome DB errato")
            Exit Sub
        End If
        If IsNt(Percorso_db) = True Then
            MsgBox("Nome file errato")
            Exit Sub
        End If
        If Dir(Percorso_db) = "" Then
            MsgBox(Percorso_db)
            Exit Sub
        End If
        On Error Resume Next
        Dim Uid As String
        Dim PWD As String
        ' Reads the credentials once before the loop, so every relinked table gets the same UID
        ' and PWD pair.
        Uid = ApriDbSede.Leggi_UID()
        PWD = ApriDbSede.Leggi_PWD()
        Dim sNewAccoungString As String = ";UID=" & Uid & ";PWD=" & PWD

        FormRefreshLinks.Show()
        FormRefreshLinks.Refresh()
        Dim cat As New ADOX.Catalog
        Dim tbl As ADOX.Table

        Dim Esistente As String
        Esistente = Percorso_db

        Dim conn As ADODB.Connection
        conn = New ADODB.Connection

        conn.ConnectionString = "Provider=Microsoft.ACE.OLEDB.12.0;Data Source=" & Percorso_db & ";Persist Security Info=True"
        ' Errors while opening are caught by the Resume Next set above; a connection that did not
        ' open is reported and the routine stops.
        conn.Open()
        If conn.State <> ADODB.ObjectStateEnum.adStateOpen Then
            FormRefreshLinks.Close()
            MsgBox(Err.Description)
            Exit Sub
        End If
        On Error Resume Next

        cat.ActiveConnection = conn

        ApriDbSede.Stringa = "Npw_server"
        On Error GoTo ERRORE
        ' Closes the progress form before leaving, because the normal close at the end would be
        ' skipped.
        If IsNt(cat.Tables.Count) = True Then FormRefreshLinks.Close() : Exit Sub
        cat.Tables.Refresh()

        For Each tbl In cat.Tables

            Dim oTbl = tbl
            If oTbl.Type = "LINK" Or tbl.Type = "PASS-THROUGH" Then

                If LCase(oTbl.Name) = "dbo_fattura" Then GoTo PROSSIMO

                If LCase(oTbl.Name) = "dbo_TotaliIva" Then GoTo PROSSIMO
                If LCase(oTbl.Name) = "dbo_stampabolla" Then GoTo PROSSIMO

                If LCase(oTbl.Name) = "dbo_chiusura" Then GoTo PROSSIMO

                If LCase(oTbl.Name) = "dbo_utile" Then GoTo PROSSIMO
                If LCase(oTbl.Name) = "dbo_stampabolla" Then GoTo PROSSIMO
                If LCase(oTbl.Name) = "dbo_fattura" Then GoTo PROSSIMO

                If LCase(oTbl.Name) = "dbo_ordine" Then GoTo PROSSIMO
                If LCase(oTbl.Name) = "dbo_piedeordine" Then GoTo PROSSIMO

                If LCase(oTbl.Name) = "dbo_bolla" Then GoTo PROSSIMO
                If LCase(oTbl.Name) = "dbo_offerta" Then GoTo PROSSIMO

                If LCase(oTbl.Name) = "dbo_piedebolla" Then GoTo PROSSIMO
                If LCase(oTbl.Name) = "dbo_totaliiva" Then GoTo PROSSIMO
                If LCase(oTbl.Name) = "dbo_scadenzefattura" Then GoTo PROSSIMO
                If LCase(oTbl.Name) = "dbo_piedefattura" Then GoTo PROSSIMO
                If LCase(oTbl.Name) = "dbo_stampabolla" Then GoTo PROSSIMO

                If LCase(oTbl.Name) = "dbo_fattura" Then GoTo PROSSIMO
                If LCase(oTbl.Name) = "dbo_TotaliIva" Then GoTo PROSSIMO
                If LCase(oTbl.Name) = "dbo_stampabolla" Then GoTo PROSSIMO

                If LCase(oTbl.Name) = "dbo_chiusura" Then GoTo PROSSIMO

                If LCase(oTbl.Name) = "dbo_utile" Then GoTo PROSSIMO
                If LCase(oTbl.Name) = "dbo_stampabolla" Then GoTo PROSSIMO
                If LCase(oTbl.Name) = "dbo_fattura" Then GoTo PROSSIMO

                If LCase(oTbl.Name) = "dbo_ordine" Then GoTo PROSSIMO
                If LCase(oTbl.Name) = "dbo_piedeordine" Then GoTo PROSSIMO

                If LCase(oTbl.Name) = "dbo_bolla" Then GoTo PROSSIMO
                If LCase(oTbl.Name) = "dbo_piedebolla" Then GoTo PROSSIMO
                If LCase(oTbl.Name) = "dbo_totaliiva" Then GoTo PROSSIMO
                If LCase(oTbl.Name) = "dbo_scadenzefattura" Then GoTo PROSSIMO
                If LCase(oTbl.Name) = "dbo_piedefattura" Then GoTo PROSSIMO
                If LCase(oTbl.Name) = "dbo_stampabolla" Then GoTo PROSSIMO

                If LCase(oTbl.Name) = "dbo_offerta" Then GoTo PROSSIMO
                If LCase(oTbl.Name) = "dbo_piedeofferta" Then GoTo PROSSIMO
                ' Reads property index 5 as the current connection string. Links containing
                ' npw_temp in any case are skipped below.
                ApriDbSede.Stringa = oTbl.Properties(5).Value

                If LCase(ApriDbSede.Stringa) Like "*npw_temp*" Then GoTo PROSSIMO

                ' With Nome_Db = "Archivio" this gives "ODBC;DSN=Npw_server;Description= Database
                ' Npw;Trusted_Connection=Yes;APP=Microsoft
                ' Office;DATABASE=Archivio;UID=<uid>;PWD=<pwd>".
                ApriDbSede.Stringa = "ODBC;DSN=Npw_server;Description= Database Npw;Trusted_Connection=Yes;APP=Microsoft Office;DATABASE=" & Nome_Db & sNewAccoungString
                oTbl.Properties(5).Value = ApriDbSede.Stringa

                ' Reads the stored value back, so Stringa reflects what the table kept rather than
                ' what was assigned.
                ApriDbSede.Stringa = oTbl.Properties(5).Value

PROSSIMO:
                oTbl.Properties.Refresh()

                ' From here on, errors for the rest of this table and for later tables are passed
                ' over by Resume Next instead of the ERRORE handler.
                On Error Resume Next


                ' Replace is case-sensitive by default, so "dbo_clienti" is shown as "CLIENTI",
                ' while a name starting with "DBO_" keeps that prefix.
                FormRefreshLinks.Label2.Text = UCase(Replace(oTbl.Name, "dbo_", ""))
                FormRefreshLinks.Label2.Refresh()
            End If

        Next


        cat = Nothing
        conn.Close()
        ' Called while the progress form is still open, because the routine writes each of its
        ' table names to Label2 on the same form.
        RefreshLinksPersonalizzate()
        FormRefreshLinks.Close()

        Exit Sub
ERRORE:

        ' Goes on with the next statement without showing the error.
        Resume Next

    End Sub

    ''' <summary>
    ''' Relinks the link and pass-through tables of Npw_personalizzate.mdb in NomeFolderTemp with
    ''' the same string RefreshLinks builds. It does this for every such table except those whose
    ''' string contains npw_temp.
    ''' </summary>
    Public Sub RefreshLinksPersonalizzate()

        Dim cat As New ADOX.Catalog
        Dim tbl As ADOX.Table
        Dim Uid As String
        Dim PWD As String
        Uid = ApriDbSede.Leggi_UID()
        PWD = ApriDbSede.Leggi_PWD()
        Dim sNewAccoungString As String = ";UID=" & Uid & ";PWD=" & PWD
        Dim pathcomp As String = NomeFolderTemp & "\Npw_personalizzate.mdb"
        ' Exits quietly when the personalised database file is not present.
        If Dir(pathcomp) = "" Then
            Exit Sub
        End If

        Dim conn As ADODB.Connection
        conn = New ADODB.Connection

        conn.ConnectionString = "Provider=Microsoft.ACE.OLEDB.12.0;Data Source=" & NomeFolderTemp & "\Npw_personalizzate.mdb"
        conn.Open()
        On Error Resume Next

        cat.ActiveConnection = conn

        ApriDbSede.Stringa = "Npw_server"
        On Error GoTo ERRORE
        ' This early exit leaves the connection open and does not close the progress form.
        If IsNt(cat.Tables.Count) = True Then Exit Sub
        cat.Tables.Refresh()

        For Each tbl In cat.Tables

            Dim oTbl = tbl
            If oTbl.Type = "LINK" Or tbl.Type = "PASS-THROUGH" Then
                ApriDbSede.Stringa = oTbl.Properties(5).Value
                ' Links whose string contains npw_temp fall into the empty branch and keep their
                ' current connection.
                If LCase(ApriDbSede.Stringa) Like "*npw_temp*" Then

                Else

                    ApriDbSede.Stringa = "ODBC;DSN=Npw_server;Description= Database Npw;Trusted_Connection=Yes;APP=Microsoft Office;DATABASE=" & Nome_Db & sNewAccoungString
                    oTbl.Properties(5).Value = ApriDbSede.Stringa

                    ' Reads the stored string back into Stringa, as in RefreshLinks.
                    ApriDbSede.Stringa = oTbl.Properties(5).Value

                End If

                oTbl.Properties.Refresh()
                ' After the first table is processed, errors in later tables are skipped by Resume
                ' Next rather than by ERRORE.
                On Error Resume Next


                FormRefreshLinks.Label2.Text = UCase(Replace(oTbl.Name, "dbo_", ""))
                FormRefreshLinks.Label2.Refresh()
            End If

        Next

        cat = Nothing
        conn.Close()
        conn = Nothing

        ' Closes the progress form. RefreshLinks also closes it right after this call returns.
        FormRefreshLinks.Close()
        Exit Sub
ERRORE:

        ' Goes on with the next statement without showing the error.
        Resume Next

    End Sub

End Module
