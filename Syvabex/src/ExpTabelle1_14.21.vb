' Copies rows of PrevisionaleAnno and PrevisionaleDebiti from the database named by
' ApriDbSede.Nome_Db into the same tables of the database named by Nome_Database. Each procedure
' builds one INSERT ... SELECT statement in the module-level Ssql string and hands it to
' CreaEseguiSpExport to run. Because both procedures reset and fill the shared Ssql, they must not
' be interleaved while a statement is being built. A source row is copied in either of two cases.
' In the first, its IdProposta matches a Progetti ID already in the target. In the second,
' IdProposta is 10000001 and idsedecompetenza passes a filter chosen from ExportField, the
' StringheSedi flags and CondividiSedi.
Partial Module ExpTabelle1_14
    ''' <summary>
    ''' Neither parameter is reassigned, so ByRef changes nothing for the caller. C_Sede is
    ''' concatenated straight into the SQL text, so a value of 5 becomes "idsedecompetenza = 5" in
    ''' the statement.
    ''' </summary>
    Public Sub Export_PrevisionaleAnno(ByRef Nome_Database As String, ByRef C_Sede As Double)
        ' On any error the handler shows the message and then continues with the statement after
        ' the one that failed, so errors are not passed back to the caller.
        On Error GoTo Exp1_Err
        Err.Clear()
        ' Ssql is shared module state, and clearing it first keeps text from an earlier export out
        ' of this statement.
        Ssql = ""
        ' INSERT ... SELECT pairs columns by position, so this column list must keep the same
        ' order and count as the SELECT list below.
        Ssql = Ssql & vbCrLf & "INSERT INTO [" & Nome_Database & "].[dbo].[PrevisionaleAnno] ("
        Ssql = Ssql & vbCrLf & "IdProposta"
        Ssql = Ssql & vbCrLf & " ,DescrizioneAttività"
        Ssql = Ssql & vbCrLf & " ,ANNO"
        Ssql = Ssql & vbCrLf & " ,IdConto"
        Ssql = Ssql & vbCrLf & " ,IdValuta"
        Ssql = Ssql & vbCrLf & " ,Tasso"
        Ssql = Ssql & vbCrLf & " ,Precedente"
        Ssql = Ssql & vbCrLf & " ,Mese1"
        Ssql = Ssql & vbCrLf & " ,Mese2"
        Ssql = Ssql & vbCrLf & " ,Mese3"
        Ssql = Ssql & vbCrLf & " ,Mese4"
        Ssql = Ssql & vbCrLf & " ,Mese5"
        Ssql = Ssql & vbCrLf & " ,Mese6"
        Ssql = Ssql & vbCrLf & " ,Mese7"
        Ssql = Ssql & vbCrLf & " ,Mese8"
        Ssql = Ssql & vbCrLf & " ,Mese9"
        Ssql = Ssql & vbCrLf & " ,Mese10"
        Ssql = Ssql & vbCrLf & " ,Mese11"
        Ssql = Ssql & vbCrLf & " ,Mese12"
        Ssql = Ssql & vbCrLf & " ,Successivo"
        Ssql = Ssql & vbCrLf & " ,IdRisorsa"
        Ssql = Ssql & vbCrLf & " ,idsedecompetenza"
        Ssql = Ssql & vbCrLf & "  ,Spese1  "
        Ssql = Ssql & vbCrLf & "  ,Spese2  "
        Ssql = Ssql & vbCrLf & "  ,Spese3  "
        Ssql = Ssql & vbCrLf & "  ,Spese4  "
        Ssql = Ssql & vbCrLf & "  ,Spese5  "
        Ssql = Ssql & vbCrLf & "  ,Spese6  "
        Ssql = Ssql & vbCrLf & "  ,Spese7  "
        Ssql = Ssql & vbCrLf & "  ,Spese8  "
        Ssql = Ssql & vbCrLf & "  ,Spese9  "
        Ssql = Ssql & vbCrLf & "  ,Spese10  "
        Ssql = Ssql & vbCrLf & "  ,Spese11  "
        Ssql = Ssql & vbCrLf & "  ,Spese12  "
        Ssql = Ssql & vbCrLf & "  ,SpeseP  "
        Ssql = Ssql & vbCrLf & "  ,SpeseD  "
        Ssql = Ssql & vbCrLf & " ,IdContoRec"
        Ssql = Ssql & vbCrLf & " ,Budget"

        Ssql = Ssql & vbCrLf & " )"

        ' The SELECT list mirrors the INSERT list name for name, so each column is copied into the
        ' column of the same name.
        Ssql = Ssql & vbCrLf & " SELECT "
        Ssql = Ssql & vbCrLf & "IdProposta"
        Ssql = Ssql & vbCrLf & " ,DescrizioneAttività"
        Ssql = Ssql & vbCrLf & " ,ANNO"
        Ssql = Ssql & vbCrLf & " ,IdConto"
        Ssql = Ssql & vbCrLf & " ,IdValuta"
        Ssql = Ssql & vbCrLf & " ,Tasso"
        Ssql = Ssql & vbCrLf & " ,Precedente"
        Ssql = Ssql & vbCrLf & " ,Mese1"
        Ssql = Ssql & vbCrLf & " ,Mese2"
        Ssql = Ssql & vbCrLf & " ,Mese3"
        Ssql = Ssql & vbCrLf & " ,Mese4"
        Ssql = Ssql & vbCrLf & " ,Mese5"
        Ssql = Ssql & vbCrLf & " ,Mese6"
        Ssql = Ssql & vbCrLf & " ,Mese7"
        Ssql = Ssql & vbCrLf & " ,Mese8"
        Ssql = Ssql & vbCrLf & " ,Mese9"
        Ssql = Ssql & vbCrLf & " ,Mese10"
        Ssql = Ssql & vbCrLf & " ,Mese11"
        Ssql = Ssql & vbCrLf & " ,Mese12"
        Ssql = Ssql & vbCrLf & " ,Successivo"
        Ssql = Ssql & vbCrLf & " ,IdRisorsa"
        Ssql = Ssql & vbCrLf & " ,idsedecompetenza"
        Ssql = Ssql & vbCrLf & "  ,Spese1  "
        Ssql = Ssql & vbCrLf & "  ,Spese2  "
        Ssql = Ssql & vbCrLf & "  ,Spese3  "
        Ssql = Ssql & vbCrLf & "  ,Spese4  "
        Ssql = Ssql & vbCrLf & "  ,Spese5  "
        Ssql = Ssql & vbCrLf & "  ,Spese6  "
        Ssql = Ssql & vbCrLf & "  ,Spese7  "
        Ssql = Ssql & vbCrLf & "  ,Spese8  "
        Ssql = Ssql & vbCrLf & "  ,Spese9  "
        Ssql = Ssql & vbCrLf & "  ,Spese10  "
        Ssql = Ssql & vbCrLf & "  ,Spese11  "
        Ssql = Ssql & vbCrLf & "  ,Spese12  "
        Ssql = Ssql & vbCrLf & "  ,SpeseP  "
        Ssql = Ssql & vbCrLf & "  ,SpeseD  "
        Ssql = Ssql & vbCrLf & " ,IdContoRec"
        Ssql = Ssql & vbCrLf & " ,Budget"

        ' The source database name is read from ApriDbSede when the text is built, so it must
        ' already point at the source database before this call.
        Ssql = Ssql & vbCrLf & " from [" & ApriDbSede.Nome_Db & "].[dbo].[PrevisionaleAnno]"
        Ssql = Ssql & vbCrLf & " where "
        ' The correlated subquery names the source table with its full three-part name because no
        ' alias is given. A row passes when the target's Progetti already holds its IdProposta.
        Ssql = Ssql & vbCrLf & " Exists ( select ID  "
        Ssql = Ssql & vbCrLf & " from [" & Nome_Database & "].[dbo].[Progetti]"
        Ssql = Ssql & vbCrLf & " where "
        Ssql = Ssql & vbCrLf & " ID = [" & ApriDbSede.Nome_Db & "].[dbo].[PrevisionaleAnno].IDProposta"
        ' ID 10000001 is excluded here, so rows with that IdProposta are decided only by the sede
        ' filter after OR.
        Ssql = Ssql & vbCrLf & " and not ID = 10000001)"
        Ssql = Ssql & vbCrLf & " OR "
        ' This opens two parentheses. Each branch below adds a balanced group of its own, and the
        ' "))" after the If block closes both.
        Ssql = Ssql & vbCrLf & " (Idproposta= 10000001 and ("
        ' When ExportField is set, only rows whose idsedecompetenza equals C_Sede are taken, and
        ' the StringheSedi flags are ignored.
        If ExportField = True Then
            Ssql = Ssql & vbCrLf & "" & ""
            Ssql = Ssql & vbCrLf & " (idsedecompetenza = " & C_Sede
            Ssql = Ssql & vbCrLf & ")"
        Else
            ' ExportBranch is tested before ExportArea, so when both are true the area filter is
            ' not used.
            If StringheSedi.ExportBranch = True Then
                If CondividiSedi = False Then
                    Ssql = Ssql & vbCrLf & "" & ""
                    Ssql = Ssql & vbCrLf & "("
                    Ssql = Ssql & vbCrLf & "[IdSedecompetenza] = " & C_Sede
                    Ssql = Ssql & vbCrLf & ")"
                Else
                    Ssql = Ssql & vbCrLf & " (idsedecompetenza = " & C_Sede
                    Ssql = Ssql & vbCrLf & ")"
                    ' The returned fragment lands after the equality group but still inside the
                    ' "and (" group. It therefore has to read as a valid continuation of that
                    ' condition, for instance by starting with OR.
                    Ssql = Ssql & vbCrLf & StringheSedi.StringaSedeExport("PrevisionaleAnno", "idsedecompetenza", C_Sede)
                End If
            Else
                Rem se sede o area 
                If StringheSedi.ExportArea = True Then
                    ' The area fragment is requested with only the table and column names; C_Sede
                    ' is not passed to it.
                    Ssql = Ssql & vbCrLf & " (idsedecompetenza = " & C_Sede
                    Ssql = Ssql & vbCrLf & ")"
                    Ssql = Ssql & vbCrLf & StringheSedi.StringaSedeExportAreaGeo("PrevisionaleAnno", "idsedecompetenza")
                Else
                    ' This works like the ExportBranch case but reads
                    ' VariabiliComuni.CondividiSedi. False keeps only C_Sede, and true appends the
                    ' StringaSedeExport fragment.
                    If Not VariabiliComuni.CondividiSedi Then
                        Ssql = Ssql & vbCrLf & "" & ""
                        Ssql = Ssql & vbCrLf & "("
                        Ssql = Ssql & vbCrLf & "[IdSedecompetenza] = " & C_Sede
                        Ssql = Ssql & vbCrLf & ")"
                    Else
                        Ssql = Ssql & vbCrLf & " (idsedecompetenza = " & C_Sede
                        Ssql = Ssql & vbCrLf & ")"
                        Ssql = Ssql & vbCrLf & StringheSedi.StringaSedeExport("PrevisionaleAnno", "idsedecompetenza", C_Sede)
                    End If
                End If
            End If
        End If
        ' For C_Sede = 5 with ExportField set, the tail reads "(Idproposta= 10000001 and (
        ' (idsedecompetenza = 5 ) ))", spread over several lines.
        Ssql = Ssql & vbCrLf & "))"
        ' The finished statement is handed to CreaEseguiSpExport. Any error raised there is caught
        ' by Exp1_Err.
        CreaEseguiSpExport(Ssql)
        Exit Sub
Exp1_Err:
        ' After the message, Resume Next continues at the statement following the failing one.
        ' When execution itself failed, that statement is Exit Sub.
        MsgBox(Err.Description)
        Resume Next
    End Sub
    ''' <summary>
    ''' Applies the same row selection as Export_PrevisionaleAnno to PrevisionaleDebiti, requesting
    ''' the filter fragments for this table name.
    ''' </summary>
    Public Sub Export_PrevisionaleDebiti(ByRef Nome_Database As String, ByRef C_Sede As Double)
        On Error GoTo Exp1_Err
        Err.Clear()
        Ssql = ""
        Ssql = Ssql & vbCrLf & "INSERT INTO [" & Nome_Database & "].[dbo].[PrevisionaleDebiti] ("
        Ssql = Ssql & vbCrLf & "IdProposta"
        Ssql = Ssql & vbCrLf & " ,DescrizioneAttività"
        Ssql = Ssql & vbCrLf & " ,ANNO"
        Ssql = Ssql & vbCrLf & " ,IdConto"
        Ssql = Ssql & vbCrLf & " ,IdValuta"
        Ssql = Ssql & vbCrLf & " ,Tasso"
        Ssql = Ssql & vbCrLf & " ,Precedente"
        Ssql = Ssql & vbCrLf & " ,Mese1"
        Ssql = Ssql & vbCrLf & " ,Mese2"
        Ssql = Ssql & vbCrLf & " ,Mese3"
        Ssql = Ssql & vbCrLf & " ,Mese4"
        Ssql = Ssql & vbCrLf & " ,Mese5"
        Ssql = Ssql & vbCrLf & " ,Mese6"
        Ssql = Ssql & vbCrLf & " ,Mese7"
        Ssql = Ssql & vbCrLf & " ,Mese8"
        Ssql = Ssql & vbCrLf & " ,Mese9"
        Ssql = Ssql & vbCrLf & " ,Mese10"
        Ssql = Ssql & vbCrLf & " ,Mese11"
        Ssql = Ssql & vbCrLf & " ,Mese12"
        Ssql = Ssql & vbCrLf & " ,Successivo"
        Ssql = Ssql & vbCrLf & " ,IdRisorsa"
        Ssql = Ssql & vbCrLf & " ,idsedecompetenza"
        Ssql = Ssql & vbCrLf & "  ,Spese1  "
        Ssql = Ssql & vbCrLf & "  ,Spese2  "
        Ssql = Ssql & vbCrLf & "  ,Spese3  "
        Ssql = Ssql & vbCrLf & "  ,Spese4  "
        Ssql = Ssql & vbCrLf & "  ,Spese5  "
        Ssql = Ssql & vbCrLf & "  ,Spese6  "
        Ssql = Ssql & vbCrLf & "  ,Spese7  "
        Ssql = Ssql & vbCrLf & "  ,Spese8  "
        Ssql = Ssql & vbCrLf & "  ,Spese9  "
        Ssql = Ssql & vbCrLf & "  ,Spese10  "
        Ssql = Ssql & vbCrLf & "  ,Spese11  "
        Ssql = Ssql & vbCrLf & "  ,Spese12  "
        ' This list stops at Spese12, so SpeseP, SpeseD, IdContoRec and Budget are not copied for
        ' this table. The SELECT list below must match it column for column.
        Ssql = Ssql & vbCrLf & " )"

        Ssql = Ssql & vbCrLf & " SELECT "
        Ssql = Ssql & vbCrLf & "IdProposta"
        Ssql = Ssql & vbCrLf & " ,DescrizioneAttività"
        Ssql = Ssql & vbCrLf & " ,ANNO"
        Ssql = Ssql & vbCrLf & " ,IdConto"
        Ssql = Ssql & vbCrLf & " ,IdValuta"
        Ssql = Ssql & vbCrLf & " ,Tasso"
        Ssql = Ssql & vbCrLf & " ,Precedente"
        Ssql = Ssql & vbCrLf & " ,Mese1"
        Ssql = Ssql & vbCrLf & " ,Mese2"
        Ssql = Ssql & vbCrLf & " ,Mese3"
        Ssql = Ssql & vbCrLf & " ,Mese4"
        Ssql = Ssql & vbCrLf & " ,Mese5"
        Ssql = Ssql & vbCrLf & " ,Mese6"
        Ssql = Ssql & vbCrLf & " ,Mese7"
        Ssql = Ssql & vbCrLf & " ,Mese8"
        Ssql = Ssql & vbCrLf & " ,Mese9"
        Ssql = Ssql & vbCrLf & " ,Mese10"
        Ssql = Ssql & vbCrLf & " ,Mese11"
        Ssql = Ssql & vbCrLf & " ,Mese12"
        Ssql = Ssql & vbCrLf & " ,Successivo"
        Ssql = Ssql & vbCrLf & " ,IdRisorsa"
        Ssql = Ssql & vbCrLf & " ,idsedecompetenza"
        Ssql = Ssql & vbCrLf & "  ,Spese1  "
        Ssql = Ssql & vbCrLf & "  ,Spese2  "
        Ssql = Ssql & vbCrLf & "  ,Spese3  "
        Ssql = Ssql & vbCrLf & "  ,Spese4  "
        Ssql = Ssql & vbCrLf & "  ,Spese5  "
        Ssql = Ssql & vbCrLf & "  ,Spese6  "
        Ssql = Ssql & vbCrLf & "  ,Spese7  "
        Ssql = Ssql & vbCrLf & "  ,Spese8  "
        Ssql = Ssql & vbCrLf & "  ,Spese9  "
        Ssql = Ssql & vbCrLf & "  ,Spese10  "
        Ssql = Ssql & vbCrLf & "  ,Spese11  "
        Ssql = Ssql & vbCrLf & "  ,Spese12  "

        ' Rows are read from ApriDbSede.Nome_Db and checked against Progetti in Nome_Database, as
        ' in the previous procedure.
        Ssql = Ssql & vbCrLf & " from [" & ApriDbSede.Nome_Db & "].[dbo].[PrevisionaleDebiti]"
        Ssql = Ssql & vbCrLf & " where "
        Ssql = Ssql & vbCrLf & " Exists ( select ID  "
        Ssql = Ssql & vbCrLf & " from [" & Nome_Database & "].[dbo].[Progetti]"
        Ssql = Ssql & vbCrLf & " where "
        Ssql = Ssql & vbCrLf & " ID = [" & ApriDbSede.Nome_Db & "].[dbo].[PrevisionaleDebiti].IDProposta"
        Ssql = Ssql & vbCrLf & " and not ID = 10000001)"
        Ssql = Ssql & vbCrLf & " OR "
        ' Rows with this IdProposta were excluded from the Exists test above, so they are copied
        ' only if they pass the sede filter that follows.
        Ssql = Ssql & vbCrLf & " (Idproposta= 10000001 and ("
        ' This is the same branch order as before: ExportField first, then ExportBranch, then
        ' ExportArea, then the CondividiSedi fallback.
        If ExportField = True Then
            Ssql = Ssql & vbCrLf & "" & ""
            Ssql = Ssql & vbCrLf & " (idsedecompetenza = " & C_Sede
            Ssql = Ssql & vbCrLf & ")"
        Else
            If StringheSedi.ExportBranch = True Then
                If CondividiSedi = False Then
                    Ssql = Ssql & vbCrLf & "" & ""
                    Ssql = Ssql & vbCrLf & "("
                    Ssql = Ssql & vbCrLf & "[IdSedecompetenza] = " & C_Sede
                    Ssql = Ssql & vbCrLf & ")"
                Else
                    Ssql = Ssql & vbCrLf & " (idsedecompetenza = " & C_Sede
                    Ssql = Ssql & vbCrLf & ")"
                    Ssql = Ssql & vbCrLf & StringheSedi.StringaSedeExport("PrevisionaleDebiti", "idsedecompetenza", C_Sede)
                End If
            Else
                Rem se sede o area 
                If StringheSedi.ExportArea = True Then
                    Ssql = Ssql & vbCrLf & " (idsedecompetenza = " & C_Sede
                    Ssql = Ssql & vbCrLf & ")"
                    Ssql = Ssql & vbCrLf & StringheSedi.StringaSedeExportAreaGeo("PrevisionaleDebiti", "idsedecompetenza")
                Else
                    If Not VariabiliComuni.CondividiSedi Then
                        Ssql = Ssql & vbCrLf & "" & ""
                        Ssql = Ssql & vbCrLf & "("
                        Ssql = Ssql & vbCrLf & "[IdSedecompetenza] = " & C_Sede
                        Ssql = Ssql & vbCrLf & ")"
                    Else
                        Ssql = Ssql & vbCrLf & " (idsedecompetenza = " & C_Sede
                        Ssql = Ssql & vbCrLf & ")"
                        Ssql = Ssql & vbCrLf & StringheSedi.StringaSedeExport("PrevisionaleDebiti", "idsedecompetenza", C_Sede)
                    End If
                End If
            End If
        End If

        ' Closes the two groups opened by the "(Idproposta= 10000001 and (" line. The parentheses
        ' added inside each branch are already balanced.
        Ssql = Ssql & vbCrLf & "))"
        ' Each call inserts every selected row again, so repeating it against the same target adds
        ' the rows a second time unless the target rejects them.
        CreaEseguiSpExport(Ssql)
        Exit Sub
Exp1_Err:
        ' The message box is the only report of a failure. Execution then resumes at the next
        ' statement rather than leaving the procedure at once.
        MsgBox(Err.Description)
        Resume Next
    End Sub

End Module
