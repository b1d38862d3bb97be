' Checks the program's licence against the ControlloLicenza table in the CoGeDatiAzienda database,
' through the module's ADODB connection. The stored ChiaveAccesso is compared with the local
' ChiaveAccesso after CalcolaLicenza is called with it. When they do not match, the stored
' DataDemo date decides whether the demo period has run out, and a null key with no date starts a
' 20-day demo. LeggiDataLicenza creates the table when it is missing and ends the program on
' expiry. Non_LeggiDataLicenza needs an existing row, and returns False on expiry or True
' otherwise. Both use the shared rrcd1 recordset and TblInput, and release state with Close_rrcd.
Imports ADODB
Module DataLicenza
    Dim CnLicenza As New ADODB.Connection
    Public Function LeggiDataLicenza() As Boolean

        Dim ChiaveAccesso As String = ""

        LeggiDataLicenza = False
        ' If opening the database fails, er_open shows the error text and resumes at the next
        ' line.
        On Error GoTo er_open

        CnLicenza.Open(ConnServerLocale & "DATABase=CoGeDatiAzienda")

        On Error Resume Next

        ' When the table already exists, the CREATE fails and the error is skipped, so this line
        ' only creates the table on first use.
        Dim Tbl1 As String = "CREATE TABLE ControlloLicenza ("
        Tbl1 = Tbl1 & vbTab & "Id int NOT NULL IDENTITY (1, 1),"
        Tbl1 = Tbl1 & vbTab & "datademo smalldatetime NULL,"
        Tbl1 = Tbl1 & " ChiaveProgramma nvarchar (50) NULL,"
        Tbl1 = Tbl1 & vbTab & "ChiaveAccesso nvarchar(255) NULL,"
        Tbl1 = Tbl1 & vbTab & "NomeAzienda nvarchar(255) NULL,"
        Tbl1 = Tbl1 & vbTab & "NomeDati nvarchar(255) NULL,"
        Tbl1 = Tbl1 & vbTab & "NomeServer nvarchar(255) NULL"
        Tbl1 = Tbl1 & vbTab & ")"
        CnLicenza.Execute(Tbl1)

        Call CalcolaLicenza(ChiaveAccesso)

        On Error Resume Next
        ' Adds the extended property that SQL Server's tools read for this table. On later runs it
        ' already exists and the error is skipped.
        sql = "EXEC sp_addextendedproperty"
        sql = sql & vbCrLf & "@name = N'microsoft_database_tools_support', "
        sql = sql & vbCrLf & "@value = '<Hide? , sysname, 1>', "
        sql = sql & vbCrLf & "@level0type ='schema', "
        sql = sql & vbCrLf & "@level0name ='dbo',  "
        sql = sql & vbCrLf & "@level1type = 'table', "
        sql = sql & vbCrLf & "@level1name = 'ControlloLicenza' "
        CnLicenza.Execute(sql)

        TblInput = "ControlloLicenza"
        On Error Resume Next
        ' A keyset cursor with pessimistic locking lets the row be edited and saved in place with
        ' Update.
        rrcd1.Open(TblInput, CnLicenza, CursorTypeEnum.adOpenKeyset, LockTypeEnum.adLockPessimistic)

        ' Only the first row of ControlloLicenza is checked. A new table gets its first row here.
        rrcd1.MoveFirst()
        If rrcd1.EOF Then rrcd1.AddNew()

        ' A Null key is no key (as in VB6, where Null = x is not True).
        If Not IsNt(rrcd1.Fields("ChiaveAccesso").Value) AndAlso rrcd1.Fields("ChiaveAccesso").Value = ChiaveAccesso Then
        Else
            If IsNt(rrcd1.Fields("ChiaveAccesso").Value) Then
                If IsNt(rrcd1.Fields("DataDemo").Value) Then
                    ' DateSerial rolls day overflow into the next month. For example, on day 25 of
                    ' a 30-day month, Day+20 gives 45, which is stored as the 15th of the next
                    ' month.
                    rrcd1.Fields("DataDemo").Value = DateSerial(Year(Today), Month(Today), Day(Today) + 20)
                    rrcd1.Update()

                Else
                End If
            Else
            End If

            ' This is reached on any key mismatch, whether the key is null or a different value,
            ' so the stored DataDemo alone decides expiry.
            If Today > CDate(rrcd1.Fields("DataDemo").Value) Then
                rrcd1.Close()
                CnLicenza.Close()
                Close_rrcd()
                MsgBox("Periodo demo scaduto!")
                End
            End If
        End If


        On Error Resume Next
        rrcd1.Close()
        CnLicenza.Close()
        Close_rrcd()
        Exit Function
er_open:
        ' The handler for the connection Open above.
        MsgBox(Err.Description)
        Resume Next
    End Function

    Public Function Non_LeggiDataLicenza() As Boolean

        Dim ChiaveAccesso As String = ""

        Non_LeggiDataLicenza = False
        ' This variant calls CalcolaLicenza before opening the connection, and it does not create
        ' the table.
        Call CalcolaLicenza(ChiaveAccesso)
        Call Close_rrcd()
        CnLicenza.Open(ConnServerLocale & "DATABase=CoGeDatiAzienda")
        TblInput = "ControlloLicenza"
        On Error Resume Next
        rrcd1.Open(TblInput, CnLicenza, CursorTypeEnum.adOpenKeyset, LockTypeEnum.adLockPessimistic)

        ' An empty table ends the program here instead of adding a row.
        If rrcd1.EOF Then
            MsgBox("Carica la licenza")
            End
        End If

        If rrcd1.Fields("ChiaveAccesso").Value = ChiaveAccesso Then
        Else
            If IsNt(rrcd1.Fields("ChiaveAccesso").Value) Then
                If IsNt(rrcd1.Fields("DataDemo").Value) Then
                    rrcd1.Fields("DataDemo").Value = DateSerial(Year(Today), Month(Today), Day(Today) + 20)
                    rrcd1.Update()
                    CnLicenza.Close()
                Else
                End If
            Else
            End If

            ' On expiry the caller gets False instead of the program being ended.
            If Today > CDate(rrcd1.Fields("DataDemo").Value) Then
                rrcd1.Close()
                CnLicenza.Close()
                Call Close_rrcd()
                Non_LeggiDataLicenza = False
                Exit Function
            End If
        End If


        On Error Resume Next
        rrcd1.Close()

        Close_rrcd()
        CnLicenza.Close()
        ' True is returned when the key matches or the demo date has not yet passed.
        Non_LeggiDataLicenza = True
    End Function

End Module
