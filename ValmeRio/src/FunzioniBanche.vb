''' <summary>
''' Country IBAN length checks, splitting an IBAN into bank, branch and account parts, pushing a
''' bank's new codes into payment batches, batch printing, and SEPA and currency lookups for an
''' account.
''' </summary>
Module FunzioniBanche
    ''' <summary>
    ''' Filled by VerificaIban with the parts of the last IBAN it checked. AggiornaDistinte reads
    ''' P_Abi, P_Cab and P_CCorr, so that check must run on the new IBAN just before. P_CodCtr and
    ''' P_CodCtr1 hold whatever extra segment a country has (national check digits, account type,
    ''' branch, reserved character), so their meaning depends on the country.
    ''' </summary>
    Public P_Cin As String
    Public P_Abi As String
    Public P_Cab As String
    Public P_CCorr As String
    Public P_CodCtr As String
    Public P_CodCtr1 As String
    Public PGRefNr As String
    ''' <summary>
    ''' Fills Contatti's Cin, Abi, Cab and CCORRENTE from the IBAN, only for Italian IBANs of
    ''' exactly 27 characters. Each column has its own UPDATE, so a row whose Abi already has 5
    ''' characters keeps it while its Cab can still be rewritten.
    ''' </summary>
    Public Sub RecuperaDatidaIbanITARemoved()
        On Error GoTo errore
        ' SUBSTRING is 1-based. Cin takes 3 characters from position 3: the two IBAN check digits
        ' plus the national CIN. This is the same slice VerificaIban puts in P_Cin for IT.
        sql = "UPDATE Contatti set Cin = SUBSTRING(Iban, 3, 3)"
        ' When Cin is NULL, Len(Trim(Cin)) = 3 is unknown and so is its NOT, so NULL columns are
        ' not filled. Only non-NULL values of the wrong trimmed length are rewritten. The same
        ' holds for the three UPDATEs below.
        sql = sql & vbCrLf & " Where not Len(Trim(Cin)) =3"
        sql = sql & vbCrLf & " AND Len(Iban) = 27"
        sql = sql & vbCrLf & " AND (LEFT(Iban, 2) = 'IT')"
        cn.Execute(sql)

        sql = "UPDATE Contatti set Abi = SUBSTRING(Iban, 6, 5)"
        sql = sql & vbCrLf & " Where not Len(Trim(Abi)) =5"
        sql = sql & vbCrLf & " AND Len(Iban) = 27"
        sql = sql & vbCrLf & " AND (LEFT(Iban, 2) = 'IT')"
        cn.Execute(sql)

        sql = "UPDATE Contatti set Cab = SUBSTRING(Iban, 11, 5)"
        sql = sql & vbCrLf & " Where not Len(Trim(Cab)) =5"
        sql = sql & vbCrLf & " AND Len(Iban) = 27"
        sql = sql & vbCrLf & " AND (LEFT(Iban, 2) = 'IT')"
        cn.Execute(sql)

        ' Account code runs from position 16 for 12 characters: 16 + 12 - 1 = 27, the last
        ' character of the IBAN.
        sql = "UPDATE Contatti set CCORRENTE = SUBSTRING(Iban, 16, 12)"
        sql = sql & vbCrLf & " Where not Len(Trim(CCORRENTE)) =12"
        sql = sql & vbCrLf & " AND Len(Iban) = 27"
        sql = sql & vbCrLf & " AND (LEFT(Iban, 2) = 'IT')"
        cn.Execute(sql)
        Exit Sub
' The failing statement is shown, logged through SalvaInTxtComando, and skipped. Resume Next moves
' on to the following UPDATE, so one failure does not stop the others.
errore:
        MsgBox(Err.Description)
        SalvaInTxtComando(sql)
        Resume Next
    End Sub

    ''' <summary>
    ''' Checks only the total length for the country in the first two characters, and splits the
    ''' IBAN into the module's P_ fields. It does not check the check digits or which characters
    ''' appear. A length mismatch shows a message, sets Errore and returns False.
    ''' </summary>
    Public Function VerificaIban(ByVal P_Iban As String) As Boolean
        ' An empty IBAN counts as valid. This return comes before the P_ fields are cleared, so
        ' they keep the values from the previous call.
        If IsNt(P_Iban) Then
            Return True
        End If
        ' Errore is shared module state. It is True only after a length failure in this call.
        Errore = False

        ' Only leading and trailing spaces are removed. An IBAN typed in groups of four, with
        ' inner spaces, is longer than the country length and fails.
        P_Iban = Trim(P_Iban)
        ' Everything is cleared first, so a failed check, or a country that sets only some parts,
        ' leaves the other parts empty rather than stale.
        P_Cin = ""
        P_Abi = ""
        P_Cab = ""
        P_CCorr = ""
        P_CodCtr = ""
        P_CodCtr1 = ""
        ' A prefix not listed below matches no block and still returns True, with every part empty
        ' except nothing. The country code is never checked against a list.
        VerificaIban = True
        ' Each country block does the same thing: an exact length check first, then Mid(start,
        ' length) slices. Because the length is fixed, the slices read fixed positions. The
        ' two-letter prefix can match at most one block.
        If Left(P_Iban, 2) = "AL" Then
            ' ALBANIA 
            ' AL35 202 1111 0000 0001 2345 6789
            ' AL = Codice nazionale in caratteri alfabetici (ISO 3166-1 alfa-2)
            ' 35 = Numero di controllo dellIBAN
            ' 202 = BIC dellIstituto
            ' 1111 = BBAN; codice del paese 0 0000 = Codice NCB
            ' 1 = Numero del conto
            ' 2345 6789 = i caratteri rimanenti, eventualmente separati da spazi, per formare un BBAN di 16 caratteri
            If Len(P_Iban) <> 28 Then GoTo errore
            ' Check digits are always characters 3 to 4, except for IT and SM, which take 3
            ' characters.
            P_Cin = Mid(P_Iban, 3, 2)
            P_Abi = Mid(P_Iban, 5, 3)
            P_Cab = Mid(P_Iban, 8, 4)
            P_CCorr = Mid(P_Iban, 13, 16)

        End If
        If Left(P_Iban, 2) = "AE" Then
            'EMIRATI ARABI UNITI
            ' 2 	2 	alpha (must be AE) 	ISO 3166-1 alpha-2 country code
            ' 2 	2 	num  	Check digits
            ' 3 	3 	num  	BANK CODE
            ' 16 	16 	num  	Account number
            ' Giusto
            If Len(P_Iban) <> 23 Then GoTo errore
            P_Cin = Mid(P_Iban, 3, 2)
            P_Abi = Mid(P_Iban, 5, 3)
            P_CCorr = Mid(P_Iban, 8, 16)
        End If

        If Left(P_Iban, 2) = "AD" Then
            ' ANDORRA
            ' AD12 0001 0203 0045 6789 0123
            ' AD = Codice nazionale in caratteri alfabetici (ISO 3166-1 alfa-2)
            ' 12 = Numero di controllo dellIBAN
            ' 0001 = Codice della Banca
            ' 0203 = Codice della Filiale
            ' 004567890123 = Numero di Conto
            If Len(P_Iban) <> 24 Then GoTo errore
            P_Cin = Mid(P_Iban, 3, 2)
            P_Abi = Mid(P_Iban, 5, 4)
            P_Cab = Mid(P_Iban, 9, 4)
            P_CCorr = Mid(P_Iban, 13, 12)
        End If

        If Left(P_Iban, 2) = "SA" Then
            ' Arabia Saudita
            '  2 	2 	alpha (normalement SA) 	ISO 3166-1 alpha-2 country code
            ' 2 	2 	num 	Check digits calculated as per the ISO 13616 standard
            ' 2 	2 	num 	Two-digit BANK CODE
            ' 18 	18 	alpha & num 	Account Number
            ' Giusto
            If Len(P_Iban) <> 24 Then GoTo errore
            P_Cin = Mid(P_Iban, 3, 2)
            P_Abi = Mid(P_Iban, 5, 2)
            P_CCorr = Mid(P_Iban, 7, 18)
        End If

        If Left(P_Iban, 2) = "AT" Then
            ' ALTRO   VER... 
            ' AUSTRIA
            ' AT61 1904 3002 3457 3201
            ' AT = Codice nazionale in caratteri alfabetici (ISO 3166-1 alfa-2)
            ' 61 = Numero di controllo dellIBAN
            ' 19043 = Codice della Banca
            ' 00234573201 = Numero di Conto
            If Len(P_Iban) <> 20 Then GoTo errore
            P_Cin = Mid(P_Iban, 3, 2)
            P_Abi = Mid(P_Iban, 5, 5)
            P_CCorr = Mid(P_Iban, 10, 11)
        End If
        If Left(P_Iban, 2) = "AZ" Then
            'AZERBAIGIAN
            '2 	2 	alpha (normalement AZ) 	ISO 3166-1 alpha-2 country code
            '2 	2 	num 	Check digits calculated as per the ISO 13616 standard
            '4 	4 	alpha 	BANK CODE
            '20 	20 	num 	Account Number
            '2112  
            If Len(P_Iban) <> 28 Then GoTo errore
            P_Cin = Mid(P_Iban, 3, 2)
            P_Abi = Mid(P_Iban, 5, 5)
            P_CCorr = Mid(P_Iban, 10, 19)
        End If
        If Left(P_Iban, 2) = "BH" Then
            'BAHRAIN 
            ' 2 	2 	alpha (normalement BH) 	ISO 3166-1 alpha-2 country code
            ' 2 	2 	num 	Check digits calculated as per the ISO 13616 standard
            ' 4 	4 	alpha 	Determines the bank that is servicing the account
            ' 14 	14 	num 	Account Number
            '2222
            If Len(P_Iban) <> 22 Then GoTo errore
            P_Cin = Mid(P_Iban, 3, 2)
            P_Abi = Mid(P_Iban, 5, 4)
            P_CCorr = Mid(P_Iban, 9, 14)
        End If

        If Left(P_Iban, 2) = "BE" Then
            ' BELGIO
            ' 2 	2 	alpha (must be BE) 	ISO 3166-1 alpha-2 country code
            ' 2 	2 	num 	Check digits
            ' 3 	3 	num 	BANK CODE
            ' 9 	7 	num 	Acount number
            ' 79 	2 	num 	Control digit
            ' GIUSTO
            ' BE71 0961 2345 6769
            'FORMATO GIUSTO!
            If Len(P_Iban) <> 16 Then GoTo errore
            ' BE: 2 country + 2 check + 3 bank + 7 account + 2 national check = 16. The last two
            ' characters go to P_CodCtr.
            P_Cin = Mid(P_Iban, 3, 2)
            P_Abi = Mid(P_Iban, 5, 3)
            P_CCorr = Mid(P_Iban, 8, 7)
            P_CodCtr = Mid(P_Iban, 15, 2)
        End If


        If Left(P_Iban, 2) = "BA" Then
            'BOSNIA AND HERZEGOVINA
            '2 	2 	alpha (must be BA) 	ISO 3166-1 alpha-2 country code
            '2 	2 	num 	Check digits calculated as per the ISO 13616 standard
            '3 	3 	num 	BANK CODE
            '3 	3 	num 	BRANCH CODE
            '8 	8 	num 	Account Number
            ' 2 	2 	num 	National check digits
            '2222
            If Len(P_Iban) <> 21 Then GoTo errore
            P_Cin = Mid(P_Iban, 3, 2)
            P_Abi = Mid(P_Iban, 5, 3)
            P_Cab = Mid(P_Iban, 8, 4)
            P_CCorr = Mid(P_Iban, 12, 8)
            P_CodCtr = Mid(P_Iban, 20, 2)
        End If

        If Left(P_Iban, 2) = "BG" Then
            'BULGARIA
            ' 2 	2 	alpha (must be BG) 	ISO 3166-1 alpha-2 country code
            ' 2 	2 	num 	Check digits calculated as per the ISO 13616 standard
            ' 4 	4 	alpha 	Banks BIC code
            ' 4 	4 	num 	BRANCH CODE
            ' 2 	2 	num 	Account Type
            ' 8 	8 	num 	Account Number
            '2222
            If Len(P_Iban) <> 22 Then GoTo errore
            ' BG takes characters 13 to 14, the account type, into P_CodCtr, and then the account
            ' from 15. The slices are not in string order.
            P_Cin = Mid(P_Iban, 3, 2)
            P_Abi = Mid(P_Iban, 5, 4)
            P_Cab = Mid(P_Iban, 9, 4)
            P_CCorr = Mid(P_Iban, 15, 8)
            P_CodCtr = Mid(P_Iban, 13, 2)
        End If
        If Left(P_Iban, 2) = "BR" Then
            'BRASILE

            ' 2 	2 	alpha (must be BR) 	ISO 3166-1 alpha-2 country code
            '2 	2 	num 	Check digits calculated as per the ISO 13616 standard
            '8 	8 	num 	CNPJ (tax identification number) can also be: 00000000 For Consumer Checking Account
            '5 	5 	num 	Branch Identification Code
            '1 	1 	alpha & num 	Owner Account Type Filler “C” Corporate account 
            '10 	10 	num 	Account Number
            '1 	1 	alpha & num 	First Owner Account Holder Type Indicator Filler “T” Titular “P” Procurator 
            '1   
            If Len(P_Iban) <> 29 Then GoTo errore
            P_Cin = Mid(P_Iban, 3, 2)
            P_Cab = Mid(P_Iban, 13, 5)
            P_CCorr = Mid(P_Iban, 18, 10)
        End If
        If Left(P_Iban, 2) = "CR" Then
            '  COSTA RICA
            ' 2 	2 	alpha (must be CR) 	ISO 3166-1 alpha-2 country code
            ' 2 	2 	num 	Check digits calculated as per the ISO 13616 standard
            ' 3 	3 	num 	Bank Code
            ' 14 	14 	num 	Account Number
            'GIUSTO
            If Len(P_Iban) <> 21 Then GoTo errore
            P_Cin = Mid(P_Iban, 3, 2)
            P_Abi = Mid(P_Iban, 5, 3)
            P_CCorr = Mid(P_Iban, 8, 14)
        End If
        If Left(P_Iban, 2) = "HR" Then
            '  CROAZIA (HR)
            '2 	2 	alpha (must be HR) 	ISO 3166-1 alpha-2 country code
            '2 	2 	num 	Check digits calculated as per the ISO 13616 standard
            '7 	7 	num 	BANK CODE
            '10 	10 	num 	Account Number
            If Len(P_Iban) <> 21 Then GoTo errore
            P_Cin = Mid(P_Iban, 3, 2)
            P_Abi = Mid(P_Iban, 5, 7)
            P_CCorr = Mid(P_Iban, 12, 10)
        End If
        If Left(P_Iban, 2) = "CY" Then
            'CIPRO
            ' 2 	2 	alpha (must be CY) 	ISO 3166-1 alpha-2 country code
            ' 2 	2 	num 	Check digits calculated as per the ISO 13616 standard
            ' 3 	3 	num 	BANK CODE
            ' 5 	5 	num 	BRANCH CODE
            ' 16 	16 	alpha & num 	Account Number
            'SEMBRA GIUSTO
            If Len(P_Iban) <> 28 Then GoTo errore
            P_Cin = Mid(P_Iban, 3, 2)
            P_Abi = Mid(P_Iban, 5, 3)
            P_Cab = Mid(P_Iban, 8, 5)
            P_CCorr = Mid(P_Iban, 13, 16)
        End If
        If Left(P_Iban, 2) = "DK" Then
            ' DANIMARCA
            ' 2 	2 	alpha (must be DK) 	ISO 3166-1 alpha-2 country code
            ' 2 	2 	num 	Check digits
            ' 4 	4 	num 	BANK CODE
            ' 10 	10 	num 	Account Number
            'GIUSTO  DK5750510001632292
            If Len(P_Iban) <> 18 Then GoTo errore
            P_Cin = Mid(P_Iban, 3, 2)
            P_Abi = Mid(P_Iban, 5, 4)
            P_CCorr = Mid(P_Iban, 9, 10)
        End If
        If Left(P_Iban, 2) = "EE" Then
            'Scritto bene! ESTONIA

            '2 	2 	alpha (must be EE) 	ISO 3166-1 alpha-2 country code
            '2 	2 	num 	Check digits calculated as per the ISO 13616 standard
            '2 	2 	num 	Determines the bank that is servicing the account
            '2  
            '11 	2+9 	2 num & alpha 	2 digits of branch code as a number, followed by a 1-9 alphanumeric character account number
            '1 	1 	alpha 	Check digit
            If Len(P_Iban) <> 20 Then GoTo errore
            P_Cin = Mid(P_Iban, 3, 2)
            P_Abi = Mid(P_Iban, 5, 2)
            P_Cab = Mid(P_Iban, 7, 2)
            P_CCorr = Mid(P_Iban, 9, 11)
            P_CodCtr = Mid(P_Iban, 20, 1)
        End If


        If Left(P_Iban, 2) = "EG" Then
            ' EGITTO
            ' 2 	2 	alpha (must be EG) 	ISO 3166-1 alpha-2 country code
            ' 2 	2 	num 	Check digits calculated as per the ISO 13616 standard
            ' 4 	4 	num 	Bank Code (CBE)
            ' 4 	4 	num 	Branch Code
            ' 17 	17 	num 	Account Number
            If Len(P_Iban) <> 29 Then GoTo errore
            P_Cin = Mid(P_Iban, 3, 2)
            P_Abi = Mid(P_Iban, 5, 4)
            P_Cab = Mid(P_Iban, 9, 4)
            P_CCorr = Mid(P_Iban, 13, 17)
        End If


        If Left(P_Iban, 2) = "FI" Then
            ' FINLANDIA
            ' 2 	2 	alpha (must be FI) 	ISO 3166-1 alpha-2 country code
            ' 2 	2 	num 	Check digits calculated as per the ISO 13616 standard
            ' 6 	6 	num 	BANK CODE
            ' 7 	7 	num 	Account Number
            ' 1 	1 	num 	Check digit
            ' giusto
            If Len(P_Iban) <> 18 Then GoTo errore
            P_Cin = Mid(P_Iban, 3, 2)
            P_Abi = Mid(P_Iban, 5, 6)
            P_CCorr = Mid(P_Iban, 11, 7)
            P_CodCtr = Mid(P_Iban, 18, 1)
        End If


        If Left(P_Iban, 2) = "FR" Then
            ' FRANCIA
            ' 2 	2 	alpha (must be FR) 	ISO 3166-1 alpha-2 country code
            ' 2 	2 	num 	Check digits calculated as per the ISO 13616 standard
            ' 5 	5 	num 	BANK CODE
            ' 5 	5 	num 	BRANCH CODE
            ' 11 	11 	alpha & num 	Account Number
            ' 2 	2 	num 	National check digits
            ' FR76 3000 6000 0112 3456 7890 189
            ' FR  =   Codice Nazione in lettere  
            ' 76  =   codice di controllo in formato numerico
            ' 3000 6  =   codice della Banca (5 caratteri)
            ' 000  =   codice della filiale (5 caratteri)
            ' 0112 3456 7890 1 =   numero del conto e chiave controllo interno
            ' 89 =   Control key of the account (single digit (0-9))
            If Len(P_Iban) <> 27 Then GoTo errore
            P_Cin = Mid(P_Iban, 3, 2)
            P_Abi = Mid(P_Iban, 5, 5)
            P_Cab = Mid(P_Iban, 10, 5)
            P_CCorr = Mid(P_Iban, 15, 11)
            P_CodCtr = Mid(P_Iban, 26, 2)
        End If
        If Left(P_Iban, 2) = "GE" Then
            ' GEORGIA
            ' 2 	2 	alpha (must be GE) 	ISO 3166-1 alpha-2 country code
            ' 2 	2 	num 	Check digits calculated as per the ISO 13616 standard
            ' 2 	2 	alpha 	Determines the bank that is servicing the account
            ' 16 	16 	num 	Account Number
            'giusto
            If Len(P_Iban) <> 22 Then GoTo errore
            P_Cin = Mid(P_Iban, 3, 2)
            P_Abi = Mid(P_Iban, 5, 2)
            P_CCorr = Mid(P_Iban, 7, 16)
        End If
        If Left(P_Iban, 2) = "GU" Then
            ' GUAM   non giusto ?
            ' 2 	2 	alpha (must be GU) 	ISO 3166-1 alpha-2 country code 
            ' 2 	2 	num 	Check digits calculated as per the ISO 13616 standard 
            ' 4 	4 	alpha 	Determines the bank that is servicing the account 
            ' 20 	20 	alpha & num 	Account Number 
            '6  
            If Len(P_Iban) <> 28 Then GoTo errore
            P_Cin = Mid(P_Iban, 3, 2)
            P_Abi = Mid(P_Iban, 5, 4)
            P_CCorr = Mid(P_Iban, 9, 20)
        End If

        If Left(P_Iban, 2) = "DE" Then
            ' GERMANIA   
            ' 2 	2 	ISO 3166-1 alphanum 	2 character check digit number plus 2 character alpha country code. E.g. DE for GERMANY
            ' 8 	8 	BLZ num 	BLZ code, which identifies the specific bank. For example, 78450000 for Sparkasse Ulm
            ' 10 	10 	KontoNr num 	Account number, right justified, leading characters are 0. For example, 0008764345
            ' DE 68 2105 0170 0012 3456 78
            ' DE = Germania
            ' 68 = Numero di controllo.
            ' 21050170 = Codice BBAN Banca
            ' 0012345678 = ccorrente
            If Len(P_Iban) <> 22 Then GoTo errore
            ' DE: 2 + 2 + 8 (bank code) + 10 (account) = 22. No branch code is set, so P_Cab stays
            ' empty.
            P_Cin = Mid(P_Iban, 3, 2)
            P_Abi = Mid(P_Iban, 5, 8)
            P_CCorr = Mid(P_Iban, 13, 10)
        End If

        If Left(P_Iban, 2) = "GI" Then
            ' GIBILTERRA
            ' 2 	2 	alpha (must be GI) 	ISO 3166-1 alpha-2 country code
            ' 2 	2 	num 	Check digits calculated as per the ISO 13616 standard
            ' 4 	4 	alpha 	Identifies the bank that is servicing the account
            ' 15 	15 	num 	Account Number
            'giusto
            If Len(P_Iban) <> 23 Then GoTo errore
            P_Cin = Mid(P_Iban, 3, 2)
            P_Abi = Mid(P_Iban, 5, 4)
            P_CCorr = Mid(P_Iban, 9, 15)
        End If
        If Left(P_Iban, 2) = "GR" Then
            ' GRECIA
            ' 2 	2 	alpha (must be GR) 	ISO 3166-1 alpha-2 country code
            ' 2 	2 	num 	Check digits calculated as per the ISO 13616 standard
            ' 3 	3 	num 	BANK CODE
            ' 4 	4 	num 	BRANCH CODE
            ' 16 	16 	alpha & num 	Account Number
            'giusto
            If Len(P_Iban) <> 27 Then GoTo errore
            P_Cin = Mid(P_Iban, 3, 2)
            P_Abi = Mid(P_Iban, 5, 3)
            P_Cab = Mid(P_Iban, 8, 4)
            P_CCorr = Mid(P_Iban, 12, 16)
        End If
        If Left(P_Iban, 2) = "GL" Then
            ' GROENLANDIA
            ' 2 	2 	alpha (must be GL) 	ISO 3166-1 alpha-2 country code
            ' 2 	2 	num 	Check digits calculated as per the ISO 13616 standard
            ' 4 	4 	num 	BANK CODE
            ' 10 	10 	num 	Account Number
            'GIUSTO
            If Len(P_Iban) <> 18 Then GoTo errore
            P_Cin = Mid(P_Iban, 3, 2)
            P_Abi = Mid(P_Iban, 5, 4)
            P_CCorr = Mid(P_Iban, 9, 10)
        End If
        If Left(P_Iban, 2) = "IE" Then
            ' IRLANDA
            ' 2 	2 	alpha (must be IE) 	ISO 3166-1 alpha-2 country code
            ' 2 	2 	num 	Check digits calculated as per the ISO 13616 standard
            ' 4 	4 	alpha 	BANK CODE
            ' 6 	6 	num 	BRANCH CODE
            ' 8 	8 	num 	Account Number
            'giusto
            If Len(P_Iban) <> 22 Then GoTo errore
            P_Cin = Mid(P_Iban, 3, 2)
            P_Abi = Mid(P_Iban, 5, 4)
            P_Cab = Mid(P_Iban, 9, 6)
            P_CCorr = Mid(P_Iban, 15, 8)
        End If
        If Left(P_Iban, 2) = "IS" Then
            ' ISLANDA
            ' 2 	2 	alpha (must be IS) 	ISO 3166-1 alpha-2 country code
            ' 2 	2 	num 	Check digits calculated as per the ISO 13616 standard
            ' 4 	4 	num 	BANK CODE
            ' 2 	2 	num 	BRANCH
            ' 6 	6 	num 	Account type
            ' 10 	10 	num 	Account Number
            ' 123105
            If Len(P_Iban) <> 26 Then GoTo errore
            ' IS layout by position: 5 to 8 bank, 9 to 10 into P_CodCtr, 11 to 16 into P_CCorr, 17
            ' to 26 into P_CodCtr1. Iceland is the only country that fills P_CodCtr1.
            P_Cin = Mid(P_Iban, 3, 2)
            P_Abi = Mid(P_Iban, 5, 4)
            P_CCorr = Mid(P_Iban, 11, 6)
            P_CodCtr = Mid(P_Iban, 9, 2)
            P_CodCtr1 = Mid(P_Iban, 17, 10)
        End If
        If Left(P_Iban, 2) = "JO" Then
            ' GIORDANIA
            ' 2 	2 	alpha (must be JO) 	ISO 3166-1 alpha-2 country code
            ' 2 	2 	num 	Check digits calculated as per the ISO 13616 standard
            ' 4 	4 	alpha 	Determines the bank that is servicing the account
            ' 4 	4 	num 	Branch Code
            ' 18 	18 	alpha & num 	Account Number

            If Len(P_Iban) <> 30 Then GoTo errore
            P_Cin = Mid(P_Iban, 3, 2)
            P_Abi = Mid(P_Iban, 5, 4)
            P_Cab = Mid(P_Iban, 9, 4)
            P_CCorr = Mid(P_Iban, 13, 18)
        End If
        If Left(P_Iban, 2) = "FO" Then
            '  ISOLE FEROE
            ' 2 	2 	alpha (must be FO) 	ISO 3166-1 alpha-2 country code
            '2 	2 	num 	Check digits calculated as per the ISO 13616 standard
            '4 	4 	num 	BANK CODE
            '9 	10 	num 	Account Number
            'giusto
            If Len(P_Iban) <> 18 Then GoTo errore
            P_Cin = Mid(P_Iban, 3, 2)
            P_Abi = Mid(P_Iban, 5, 4)
            P_CCorr = Mid(P_Iban, 9, 9)
        End If
        If Left(P_Iban, 2) = "MU" Then
            'Isole Mauritius
            ' 2 	2 	alpha (must be MU) 	ISO 3166-1 alpha-2 country code
            '2 	2 	num 	Check digits calculated as per the ISO 13616 standard
            '6 	6 	num 	BANK CODE INCLUDING BRANCH CODE
            '2 	2 	num 	BRANCH CODE
            '3         
            '18  
            'giusto
            If Len(P_Iban) <> 30 Then GoTo errore
            P_Cin = Mid(P_Iban, 3, 2)
            P_Abi = Mid(P_Iban, 5, 6)
            P_Cab = Mid(P_Iban, 11, 2)
            P_CCorr = Mid(P_Iban, 13, 18)
        End If
        If Left(P_Iban, 2) = "IL" Then
            ' ISRAELE
            ' 2 	2 	alpha (must be IL) 	ISO 3166-1 alpha-2 country code
            ' 2 	2 	num 	Check digits calculated as per the ISO 13616 standard
            ' 3 	3 	num 	Bank Code
            ' 3 	3 	num 	Branch Code
            ' 13 	13 	num 	Account Number
            'giusto
            If Len(P_Iban) <> 23 Then GoTo errore

            P_Cin = Mid(P_Iban, 3, 2)
            P_Abi = Mid(P_Iban, 5, 3)
            P_Cab = Mid(P_Iban, 8, 3)
            P_CCorr = Mid(P_Iban, 11, 13)
        End If
        If Left(P_Iban, 2) = "IT" Then
            'Italia
            Dim Cont As Integer
            Cont = Len(P_Iban)
            If Len(P_Iban) <> 27 Then GoTo errore
            ' IT: "IT" + 3 (check digits and CIN) + 5 ABI + 5 CAB + 12 account = 27.
            P_Cin = Mid(P_Iban, 3, 3)
            P_Abi = Mid(P_Iban, 6, 5)
            P_Cab = Mid(P_Iban, 11, 5)
            P_CCorr = Mid(P_Iban, 16, 12)
        End If
        If Left(P_Iban, 2) = "SE" Then
            ' SVEZIA
            ' 2 	2 	alpha (must be SE) 	ISO 3166-1 alpha-2 country code
            ' 2 	2 	num 	Check digits calculated as per the ISO 13616 standard
            ' 3 	3 	num 	BANK CODE (Clearing number)
            ' 17 	16 	num 	Account Number
            'giusto
            Dim Cont As Integer
            Cont = Len(P_Iban)
            If Len(P_Iban) <> 24 Then GoTo errore
            P_Cin = Mid(P_Iban, 3, 2)
            P_Abi = Mid(P_Iban, 5, 3)
            P_CCorr = Mid(P_Iban, 8, 17)
        End If
        If Left(P_Iban, 2) = "KZ" Then
            'KAZAKISTAN
            ' 2 	2 	alpha (must be KZ) 	ISO 3166-1 alpha-2 country code
            ' 2 	2 	num 	Check digits calculated as per the ISO 13616 standard
            ' 3 	3 	num 	BANK CODE
            ' 13 	13 	alpha & num 	Account Number
            'giusto
            If Len(P_Iban) <> 20 Then GoTo errore
            P_Cin = Mid(P_Iban, 3, 2)
            P_Abi = Mid(P_Iban, 5, 3)
            P_CCorr = Mid(P_Iban, 8, 13)

        End If
        If Left(P_Iban, 2) = "KW" Then
            'Kuweit
            'giusto
            If Len(P_Iban) <> 30 Then GoTo errore
            P_Cin = Mid(P_Iban, 3, 2)
            P_Abi = Mid(P_Iban, 5, 4)
            P_CCorr = Mid(P_Iban, 9, 22)
        End If
        If Left(P_Iban, 2) = "XK" Then
            'Kosovo
            ' 2 	2 	alpha (must be XK) 	ISO 3166-1 alpha-2 country code
            ' 2 	2 	num 	Check digits calculated as per the ISO 13616 standard
            ' 16 	16 	alpha & num 	Account Number
            'giusto
            If Len(P_Iban) <> 20 Then GoTo errore
            P_Cin = Mid(P_Iban, 3, 2)
            P_Abi = Mid(P_Iban, 5, 2)
            P_CCorr = Mid(P_Iban, 7, 14)
        End If
        If Left(P_Iban, 2) = "LV" Then
            ' LITUANIA
            ' 2 	2 	alpha (must be LV) 	ISO 3166-1 alpha-2 country code
            ' 2 	2 	num 	Check digits calculated as per the ISO 13616 standard
            ' 4 	4 	alpha 	BANK CODE
            ' 13 	13 	num 	Account Number
            If Len(P_Iban) <> 21 Then GoTo errore
            P_Cin = Mid(P_Iban, 3, 2)
            P_Abi = Mid(P_Iban, 5, 4)
            P_CCorr = Mid(P_Iban, 9, 13)
        End If
        If Left(P_Iban, 2) = "LB" Then
            ' LIBANO
            'giusto
            If Len(P_Iban) <> 28 Then GoTo errore
            P_Cin = Mid(P_Iban, 3, 2)
            P_Abi = Mid(P_Iban, 5, 4)
            P_CCorr = Mid(P_Iban, 9, 20)
        End If
        If Left(P_Iban, 2) = "LI" Then
            ' LIECHTENSTEIN
            ' 2 	2 	alpha (must be LI) 	ISO 3166-1 alpha-2 country code
            ' 2 	2 	num 	Check digits calculated as per the ISO 13616 standard
            ' 5 	5 	num 	BANK CODE
            ' 12 	12 	alpha & num 	Account Number
            'giusto
            If Len(P_Iban) <> 21 Then GoTo errore
            P_Cin = Mid(P_Iban, 3, 2)
            P_Abi = Mid(P_Iban, 5, 5)
            P_CCorr = Mid(P_Iban, 10, 12)
        End If
        If Left(P_Iban, 2) = "LT" Then
            ' LITUANIA
            ' 2 	2 	alpha (must be LT) 	ISO 3166-1 alpha-2 country code
            ' 2 	2 	num 	Check digits calculated as per the ISO 13616 standard
            ' 5 	5 	num 	BANK CODE
            ' 11 	11 	num 	Account Number
            If Len(P_Iban) <> 20 Then GoTo errore
            P_Cin = Mid(P_Iban, 3, 2)
            P_Abi = Mid(P_Iban, 5, 5)
            P_CCorr = Mid(P_Iban, 10, 11)
        End If
        If Left(P_Iban, 2) = "LU" Then
            ' LUSSEMBURGO
            ' 2 	2 	alpha (must be LU) 	ISO 3166-1 alpha-2 country code
            ' 2 	2 	num 	Check digits calculated as per the ISO 13616 standard
            ' 3 	3 	num 	BANK CODE
            ' 13 	13 	alpha & num 	Account Number
            'giusto
            If Len(P_Iban) <> 20 Then GoTo errore
            P_Cin = Mid(P_Iban, 3, 2)
            P_Abi = Mid(P_Iban, 5, 3)
            P_CCorr = Mid(P_Iban, 8, 13)
        End If
        If Left(P_Iban, 2) = "MK" Then

            ' MACEDONIA (FYROM)
            ' 2 	2 	alpha (must be MK) 	ISO 3166-1 alpha-2 country code
            ' 2 	2 	num 	Check digits calculated as per the ISO 13616 standard
            ' 3 	3 	num 	BANK CODE
            ' 10 	10 	alpha & num 	Account Number
            ' 2 	2 	num 	National check digits
            If Len(P_Iban) <> 19 Then GoTo errore
            P_Cin = Mid(P_Iban, 3, 2)
            P_Abi = Mid(P_Iban, 5, 3)
            P_CCorr = Mid(P_Iban, 8, 10)
            P_CodCtr = Mid(P_Iban, 18, 2)
        End If
        If Left(P_Iban, 2) = "MT" Then

            ' MALTA
            ' 2 	2 	alpha (must be MT) 	ISO 3166-1 alpha-2 country code
            ' 2 	2 	num 	Check digits calculated as per the ISO 13616 standard
            ' 2 	4 	alpha 	BANK CODE
            ' 5 	5 	num 	BRANCH CODE
            ' 16 	18 	alpha & num 	Account Number
            If Len(P_Iban) <> 31 Then GoTo errore
            P_Cin = Mid(P_Iban, 3, 2)
            P_Abi = Mid(P_Iban, 5, 4)
            P_Cab = Mid(P_Iban, 9, 5)
            P_CCorr = Mid(P_Iban, 14, 18)


        End If

        If Left(P_Iban, 2) = "MR" Then

            ' MAURITANIA
            ' 2 	2 	alpha (must be MR) 	ISO 3166-1 alpha-2 country code
            ' 2 	2 	num 	Check digits calculated as per the ISO 13616 standard
            ' 5 	5 	num 	BANK CODE
            ' 5 	5 	num 	BRANCH CODE
            ' 11 	11 	alpha & num 	Account Number
            ' 2 	2 	num 	National check digits 
            If Len(P_Iban) <> 27 Then GoTo errore
            P_Cin = Mid(P_Iban, 3, 2)
            P_Abi = Mid(P_Iban, 5, 5)
            P_Cab = Mid(P_Iban, 10, 5)
            P_CCorr = Mid(P_Iban, 15, 11)
        End If

        If Left(P_Iban, 2) = "MD" Then

            ' MOLDOVIA
            ' 2 	2 	alpha (must be MD) 	ISO 3166-1 alpha-2 country code
            ' 2 	2 	num 	Check digits calculated as per the ISO 13616 standard
            ' 20 	20 	alpha & num 	Account Number
            'giusto
            If Len(P_Iban) <> 24 Then GoTo errore
            P_Cin = Mid(P_Iban, 3, 2)
            P_Abi = Mid(P_Iban, 5, 2)
            P_CCorr = Mid(P_Iban, 7, 18)
        End If
        If Left(P_Iban, 2) = "ME" Then

            ' MONTENEGRO
            ' 2 	2 	alpha (must be ME) 	ISO 3166-1 alpha-2 country code
            ' 2 	2 	num 	Check digits calculated as per the ISO 13616 standard
            ' 3 	3 	num 	BANK CODE
            ' 13 	15-22 	num 	Account Number
            ' 2 	2 	num 	National check digits
            If Len(P_Iban) <> 22 Then GoTo errore
            P_Cin = Mid(P_Iban, 3, 2)
            P_Abi = Mid(P_Iban, 5, 3)
            P_CCorr = Mid(P_Iban, 8, 13)
            P_CodCtr = Mid(P_Iban, 21, 2)
        End If
        If Left(P_Iban, 2) = "NO" Then

            ' NORVEGIA
            ' 2 	2 	alpha (must be NO) 	ISO 3166-1 alpha-2 country code
            ' 2 	2 	num 	Check digits calculated as per the ISO 13616 standard
            ' 4 	4 	num 	BANK CODE
            ' 6 	6 	num 	Account Number
            ' 1 	1 	num 	Check digit
            If Len(P_Iban) <> 15 Then GoTo errore
            P_Cin = Mid(P_Iban, 3, 2)
            P_Abi = Mid(P_Iban, 5, 4)
            P_CCorr = Mid(P_Iban, 9, 6)
            P_CodCtr = Mid(P_Iban, 15, 1)
        End If
        If Left(P_Iban, 2) = "NL" Then

            ' OLANDA
            ' 2 	2 	alpha (must be NL) 	ISO 3166-1 alpha-2 country code
            ' 2 	2 	num 	Check digits calculated as per the ISO 13616 standard
            ' 4 	4 	alpha 	BANK CODE
            ' 10 	10 	num 	Account Number
            If Len(P_Iban) <> 18 Then GoTo errore
            P_Cin = Mid(P_Iban, 3, 2)
            P_Abi = Mid(P_Iban, 5, 4)
            P_CCorr = Mid(P_Iban, 9, 10)
        End If
        If Left(P_Iban, 2) = "PL" Then

            ' POLONIA
            ' 2 	2 	alpha (must be PL) 	ISO 3166-1 alpha-2 country code
            ' 2 	2 	num 	Check digits calculated as per the ISO 13616 standard
            ' 3 	3 	num 	BANK CODE
            ' 4 	4 	num 	BRANCH CODE
            ' 16 	16 	num 	Account Number
            ' 1 	1 	num 	Account type  
            'giusto
            If Len(P_Iban) <> 28 Then GoTo errore
            ' PL: character 12, between branch and account, goes to P_CodCtr. The account runs
            ' from 13 for 16 characters, to 28.
            P_Cin = Mid(P_Iban, 3, 2)
            P_Abi = Mid(P_Iban, 5, 3)
            P_Cab = Mid(P_Iban, 8, 4)
            P_CCorr = Mid(P_Iban, 13, 16)
            P_CodCtr = Mid(P_Iban, 12, 1)
        End If
        If Left(P_Iban, 2) = "PT" Then

            ' PORTOGALLO
            ' 2 	2 	alpha (must be PT) 	ISO 3166-1 alpha-2 country code
            ' 2 	2 	num 	Check digits calculated as per the ISO 13616 standard
            ' 4 	8 	num 	IBAN Account Number including National Account Number
            ' 11 	11 	num 	Account Number
            ' 2 	2 	num 	National check digits
            'giusto
            If Len(P_Iban) <> 25 Then GoTo errore
            P_Cin = Mid(P_Iban, 3, 2)
            P_Abi = Mid(P_Iban, 5, 8)
            P_CCorr = Mid(P_Iban, 15, 11)
            P_CodCtr = Mid(P_Iban, 13, 2)

        End If
        If Left(P_Iban, 2) = "MC" Then

            ' PRINCIPATO DI MONACO
            ' 2 	2 	alpha (must be MC) 	ISO 3166-1 alpha-2 country code
            ' 2 	2 	num 	Check digits calculated as per the ISO 13616 standard
            ' 5 	5 	num 	BANK CODE
            ' 5 	5 	num 	BRANCH CODE
            ' 11 	11 	alpha & num 	Account Number
            ' 2 	2 	num 	National check digits
            'giusto
            If Len(P_Iban) <> 27 Then GoTo errore
            P_Cin = Mid(P_Iban, 3, 2)
            P_Abi = Mid(P_Iban, 5, 5)
            P_Cab = Mid(P_Iban, 10, 5)
            P_CCorr = Mid(P_Iban, 15, 11)
            P_CodCtr = Mid(P_Iban, 26, 2)
        End If
        If Left(P_Iban, 2) = "GB" Then

            ' REGNO UNITO BANK
            ' 2 	2 	alpha (must be GB) 	ISO 3166-1 alpha-2 country code
            ' 2 	2 	num 	Check digits calculated as per the ISO 13616 standard
            ' 4 	4 	alpha 	BANK CODE
            ' 6 	6 	num 	BRANCH CODE
            ' 8 	8 	num 	Account Number
            'giusto
            If Len(P_Iban) <> 22 Then GoTo errore
            ' For GB P_Cab is not set, so it stays empty, and characters 9 to 14 are not copied
            ' into any part. AggiornaDistinte will then skip the CAB push.
            P_Cin = Mid(P_Iban, 3, 2)
            P_Abi = Mid(P_Iban, 5, 4)
            P_CCorr = Mid(P_Iban, 15, 8)
        End If
        If Left(P_Iban, 2) = "CZ" Then

            ' REPUBBLICA CECA
            ' 2 	2 	alpha (must be CZ) 	ISO 3166-1 alpha-2 country code
            ' 2 	2 	num 	Check digits calculated as per the ISO 13616 standard
            ' 4 	4 	num 	Bank Code
            ' 6 	16 	num (including leading zeros) 	Account Number
            'giusto
            If Len(P_Iban) <> 24 Then GoTo errore
            P_Cin = Mid(P_Iban, 3, 2)
            P_Abi = Mid(P_Iban, 5, 4)
            P_CCorr = Mid(P_Iban, 15, 10)
        End If

        If Left(P_Iban, 2) = "DO" Then

            ' REPUBBLICA DOMINICANA 
            ' 2 	2 	alpha (must be DO) 	ISO 3166-1 alpha-2 country code
            ' 2 	2 	num 	Check digits calculated as per the ISO 13616 standard
            ' 4 	4 	alpha & num 	BANK CODE
            ' 20 	20 	alpha & num 	Account Number
            If Len(P_Iban) <> 28 Then GoTo errore
            P_Cin = Mid(P_Iban, 3, 2)
            P_Abi = Mid(P_Iban, 5, 4)
            P_CCorr = Mid(P_Iban, 9, 20)
        End If
        If Left(P_Iban, 2) = "SM" Then
            'RSM: SAN MARINO 
            ' 2 	2 	alpha (must be SM) 	ISO 3166-1 alpha-2 country code
            ' 2 	2 	num 	Check digits calculated as per the ISO 13616 standard
            ' 1 	1 	alpha 	National check digit (CIN)
            ' 5 	5 	num 	BANK CODE
            ' 5 	5 	num 	BRANCH CODE
            ' 12 	12 	alpha & num 	Account Number
            'giusto
            If Len(P_Iban) <> 27 Then GoTo errore
            ' SM uses the Italian layout. In addition, character 5 on its own, the national CIN,
            ' also goes to P_CodCtr, so it appears both there and at the end of P_Cin.
            P_Cin = Mid(P_Iban, 3, 3)
            P_Abi = Mid(P_Iban, 6, 5)
            P_Cab = Mid(P_Iban, 11, 5)
            P_CCorr = Mid(P_Iban, 16, 12)
            P_CodCtr = Mid(P_Iban, 5, 1)
        End If
        If Left(P_Iban, 2) = "RO" Then

            ' ROMANIA
            ' 2 	2 	alpha (must be RO) 	ISO 3166-1 alpha-2 country code
            ' 2 	2 	num 	Check digits calculated as per the ISO 13616 standard
            ' 4 	4 	alpha 	BANK CODE
            ' 16 	16 	alpha & num (can contain interspersed spaces) 	Account Number
            'giusto
            If Len(P_Iban) <> 24 Then GoTo errore
            P_Cin = Mid(P_Iban, 3, 2)
            P_Abi = Mid(P_Iban, 5, 4)
            P_CCorr = Mid(P_Iban, 9, 16)
        End If
        If Left(P_Iban, 2) = "RS" Then

            ' SERBIA
            ' 2 	2 	alpha (must be RS) 	ISO 3166-1 alpha-2 country code
            ' 2 	2 	num 	Check digits calculated as per the ISO 13616 standard
            ' 3 	3 	num 	Bank Code
            ' 13 	14-18 	alpha & num 	Account Number
            ' 2 	2 	num 	National Check Digits
            'giusto
            If Len(P_Iban) <> 22 Then GoTo errore

            P_Cin = Mid(P_Iban, 3, 2)
            P_Abi = Mid(P_Iban, 5, 3)
            P_CCorr = Mid(P_Iban, 8, 13)
            P_CodCtr = Mid(P_Iban, 21, 2)
        End If

        If Left(P_Iban, 2) = "ES" Then

            ' SPAGNA
            ' 2 	2 	alpha (must be ES) 	ISO 3166-1 alpha-2 country code
            ' 2 	2 	num 	Check digits calculated as per the ISO 13616 standard
            ' 4 	4 	num 	BANK CODE
            ' 4 	4 	num 	BRANCH CODE
            ' 1 	2 	alpha & num 	Spanish Internal Account Control Digits
            ' 10 	10 	num 	Account Number
            'giusto
            If Len(P_Iban) <> 24 Then GoTo errore

            ' ES: characters 13 to 14, the internal control digits, go to P_CodCtr. The account is
            ' 15 to 24.
            P_Cin = Mid(P_Iban, 3, 2)
            P_Abi = Mid(P_Iban, 5, 4)
            P_Cab = Mid(P_Iban, 9, 4)
            P_CCorr = Mid(P_Iban, 15, 10)
            P_CodCtr = Mid(P_Iban, 13, 2)
        End If
        If Left(P_Iban, 2) = "CH" Then

            ' SVIZZERA
            ' 2 	2 	alpha (must be CH) 	ISO 3166-1 alpha-2 country code
            ' 2 	2 	num 	Check digits calculated as per the ISO 13616 standard
            ' 5 	5 	alpha & num 	BANK CODE
            ' 12 	12 	alpha & num 	Account Number
            ' 13 	13 	alpha 	VP number (if present and if Account Number is less than 12 characters)
            'giusto
            If Len(P_Iban) <> 21 Then GoTo errore
            P_Cin = Mid(P_Iban, 3, 2)
            P_Abi = Mid(P_Iban, 5, 5)
            P_CCorr = Mid(P_Iban, 10, 12)
        End If
        If Left(P_Iban, 2) = "HU" Then

            ' UNGHERIA
            ' 2 	2 	alpha (must be HU) 	ISO 3166-1 alpha-2 country code
            ' 2 	2 	num 	Check digits calculated as per the ISO 13616 standard
            ' 3 	3 	num 	BANK CODE
            ' 4 	4 	num 	BRANCH CODE
            ' 16 	16 	alpha & num 	Account Number
            'giusto
            If Len(P_Iban) <> 27 Then GoTo errore

            ' HU: character 12 goes to P_CodCtr. The account runs from 13 for 15 characters, to
            ' 27.
            P_Cin = Mid(P_Iban, 3, 2)
            P_Abi = Mid(P_Iban, 5, 3)
            P_Cab = Mid(P_Iban, 8, 4)
            P_CCorr = Mid(P_Iban, 13, 15)
            P_CodCtr = Mid(P_Iban, 12, 1)
        End If
        If Left(P_Iban, 2) = "PK" Then

            ' PAKISTAN
            ' 2 	2 	alpha (must be PK) 	ISO 3166-1 alpha-2 country code
            ' 2 	2 	num 	Check digits calculated as per the ISO 13616 standard
            ' 4 	4 	alpha 	BANK CODE
            ' 16 	16 	num 	Account Number
            'giusto
            If Len(P_Iban) <> 24 Then GoTo errore
            P_Cin = Mid(P_Iban, 3, 2)
            P_Abi = Mid(P_Iban, 5, 4)
            P_CCorr = Mid(P_Iban, 9, 16)

        End If
        If Left(P_Iban, 2) = "QA" Then

            ' QATAR
            ' 2 	2 	alpha (must be QA) 	ISO 3166-1 alpha-2 country code
            ' 2 	2 	num 	Check digits calculated as per the ISO 13616 standard
            ' 4 	4 	alpha 	BANK CODE
            ' 21 	21 	num 	Account Number
            'giusto
            If Len(P_Iban) <> 29 Then GoTo errore
            P_Cin = Mid(P_Iban, 3, 2)
            P_Abi = Mid(P_Iban, 5, 4)
            P_CCorr = Mid(P_Iban, 9, 21)
        End If
        If Left(P_Iban, 2) = "SI" Then

            ' SLOVENIA
            ' 2 	2 	alpha (must be SI) 	ISO 3166-1 alpha-2 country code
            ' 2 	2 	num 	Check digits calculated as per the ISO 13616 standard
            ' 2 	2 	num 	BANK CODE
            ' 3 	3 	num 	BRANCH CODE
            ' 9     ' giusto
            If Len(P_Iban) <> 19 Then GoTo errore
            P_Cin = Mid(P_Iban, 3, 2)
            P_Abi = Mid(P_Iban, 5, 2)
            P_Cab = Mid(P_Iban, 7, 3)
            P_CCorr = Mid(P_Iban, 10, 8)
            P_CodCtr = Mid(P_Iban, 18, 2)

        End If
        If Left(P_Iban, 2) = "SK" Then

            'SLOVACCHIA
            ' 2 	2 	alpha (must be SK) 	ISO 3166-1 alpha-2 country code
            ' 2 	2 	num 	Check digits calculated as per the ISO 13616 standard
            ' 4 	4 	num 	BANK CODE
            ' 16 	16 	num 	Account Number
            ' GIUSTO
            If Len(P_Iban) <> 24 Then GoTo errore
            P_Cin = Mid(P_Iban, 3, 2)
            P_Abi = Mid(P_Iban, 5, 4)
            P_CCorr = Mid(P_Iban, 9, 16)

        End If
        If Left(P_Iban, 2) = "SV" Then
            ' EL Salvador
            ' 2 	2 	alpha (must be SV) 	ISO 3166-1 alpha-2 country code
            ' 2 	2 	num 	Check digits calculated as per the ISO 13616 standard
            ' 4 	4 	alpha 	BANK CODE
            ' 20 	20 	num 	Account Number
            ' GIUSTO 
            If Len(P_Iban) <> 28 Then GoTo errore
            P_Cin = Mid(P_Iban, 3, 2)
            P_Abi = Mid(P_Iban, 5, 4)
            P_CCorr = Mid(P_Iban, 9, 20)
            '  GIUSTO
        End If

        If Left(P_Iban, 2) = "TL" Then
            ' EL Timor
            ' 2 	2 	alpha (must be TL) 	ISO 3166-1 alpha-2 country code
            ' 2 	2 	num 	Check digits calculated as per the ISO 13616 standard
            ' 3 	3 	num 	BANK CODE
            ' 14 	18 	num 	Account Number
            ' 2 	2 	num 	National check digits
            ' GIUSTO
            If Len(P_Iban) <> 23 Then GoTo errore
            P_Cin = Mid(P_Iban, 3, 2)
            P_Abi = Mid(P_Iban, 5, 3)
            P_CCorr = Mid(P_Iban, 8, 14)
            P_CodCtr = Mid(P_Iban, 22, 2)
        End If
        If Left(P_Iban, 2) = "TR" Then

            ' TURCHIA
            ' 2 	2 	alpha (must be TR) 	ISO 3166-1 alpha-2 country code
            ' 2 	2 	num 	Check digits calculated as per the ISO 13616 standard
            ' 5 	7 	alpha & num (can contain interspersed spaces) 	BANK CODE
            ' 1 	7 	alpha & num (can contain interspersed spaces) 	Reserved Field (should be 0)
            ' 16 	17 	alpha (can contain interspersed spaces) 	Account Number
            'giusto
            If Len(P_Iban) <> 26 Then GoTo errore
            ' TR: 5 bank characters, then a single character at 10 into P_CodCtr, then 16 account
            ' characters: 9 + 1 + 16 = 26.
            P_Cin = Mid(P_Iban, 3, 2)
            P_Abi = Mid(P_Iban, 5, 5)
            P_CodCtr = Mid(P_Iban, 10, 1)
            P_CCorr = Mid(P_Iban, 11, 16)
        End If
        If Left(P_Iban, 2) = "UA" Then

            ' UCRAINA
            ' 2 	2 	alpha (must be UA) 	ISO 3166-1 alpha-2 country code
            ' 2 	2 	num 	Check digits calculated as per the ISO 13616 standard
            ' 6 	6 	num 	BANK CODE
            ' 5 	5 	num 	Branch Code
            ' 16 	16 	num 	Account Number
            'giusto
            If Len(P_Iban) <> 29 Then GoTo errore

            P_Cin = Mid(P_Iban, 3, 2)
            P_Abi = Mid(P_Iban, 5, 6)
            P_Cab = Mid(P_Iban, 11, 5)
            P_CCorr = Mid(P_Iban, 16, 14)
        End If
        If Left(P_Iban, 2) = "VA" Then
            ' CITTA' DEL VATICANO
            ' 2 	2 	alpha (must be VA) 	ISO 3166-1 alpha-2 country code
            ' 2 	2 	num 	Check digits calculated as per the ISO 13616 standard
            ' 3 	3 	num 	BANK CODE
            ' 15 	15 	num 	Account Number
            'giusto
            If Len(P_Iban) <> 22 Then GoTo errore
            P_Cin = Mid(P_Iban, 3, 2)
            P_Abi = Mid(P_Iban, 5, 3)
            P_CCorr = Mid(P_Iban, 8, 15)

        End If
        If Left(P_Iban, 2) = "VG" Then
            'ISOLE VERGINI (BRITANNICHE)
            ' 2 	2 	alpha (must be VG) 	ISO 3166-1 alpha-2 country code
            ' 2 	2 	num 	Check digits calculated as per the ISO 13616 standard
            ' 4 	4 	alpha 	Determines the bank that is servicing the account
            ' 16 	16 	num 	Account Number
            'giusto
            If Len(P_Iban) <> 24 Then GoTo errore
            P_Cin = Mid(P_Iban, 3, 2)
            P_Abi = Mid(P_Iban, 5, 4)
            P_CCorr = Mid(P_Iban, 9, 16)
        End If
        If Left(P_Iban, 2) = "BF" Then
            'BURKINA FASO
            ' 2 	2 	alpha (must be BF) 	ISO 3166-1 alpha-2 country code
            ' 2 	2 	 num 	Check digits calculated as per the ISO 13616 standard
            ' 5 	5 	num 	BANK CODE
            ' 5 	5 	num 	BRANCH CODE
            ' 14 	14 	alpha & num 	Account Number
            '  2 	2 	num 	Account type
            'giusto
            If Len(P_Iban) <> 28 Then GoTo errore
            P_Cin = Mid(P_Iban, 3, 2)
            P_Abi = Mid(P_Iban, 5, 5)
            P_Cab = Mid(P_Iban, 10, 5)
            P_CCorr = Mid(P_Iban, 15, 14)
        End If
        If Left(P_Iban, 2) = "BI" Then
            ' BURUNDI
            ' 2 	2 	alpha (must be BI) 	ISO 3166-1 alpha-2 country code
            ' 2 	2 	num 	Check digits calculated as per the ISO 13616 standard
            ' 5 	5 	num 	Banks Code ( 3 digit ) + 0000
            ' 7 	7 	num 	Account Number( 11 digit )
            ' 2 	2 	num 	National Check Digits
            If Len(P_Iban) <> 16 Then GoTo errore
            ' From here on, several countries set only P_Cin after the length check. Bank, branch
            ' and account stay empty, so AggiornaDistinte pushes only the IBAN and CIN for them.
            P_Cin = Mid(P_Iban, 3, 2)
        End If
        If Left(P_Iban, 2) = "BJ" Then
            ' BENIN
            ' 2 	2 	alpha (must be BJ) 	ISO 3166-1 alpha-2 country code
            ' 2 	2 	num 	Check digits calculated as per the ISO 13616 standard
            ' 1 	1 	alpha 	National check digit
            ' 4 	4 	num 	Identifies the bank that is servicing the account
            ' 19 	19 	Account number that generally being the accounts RIB key (Releve d identite Bancaire) e.g. ABC1234567890
            ' BJ 68 A BJHB 0401 123456789012 34 =  28 chars

            If Len(P_Iban) <> 28 Then GoTo errore
            P_Cin = Mid(P_Iban, 3, 2)
            P_Abi = Mid(P_Iban, 5, 5)
            P_Cab = Mid(P_Iban, 10, 5)
            P_CCorr = Mid(P_Iban, 15, 14)
        End If
        If Left(P_Iban, 2) = "CG" Then
            ' CONGO (Repubblica del Congo)
            ' 2 	2 	alpha (must be CG) 	ISO 3166-1 alpha-2 country code
            ' 2 	2 	num 	Check digits calculated as per the ISO 13616 standard
            ' 5 	5 	num 	BANK CODE
            ' 5 	5 	num 	BRANCH CODE
            ' 13 	13 	alpha & num 	Account Number
            ' 2 	2 	num 	Control check digits
            If Len(P_Iban) <> 27 Then GoTo errore
            P_Cin = Mid(P_Iban, 3, 2)
            P_Abi = Mid(P_Iban, 5, 5)
            P_Cab = Mid(P_Iban, 10, 5)
            P_CCorr = Mid(P_Iban, 15, 13)
        End If
        If Left(P_Iban, 2) = "CI" Then
            ' COSTA D'AVORIO 
            ' 2 	2 	alpha (must be CI) 	ISO 3166-1 alpha-2 country code
            ' 2 	2 	num 	Check digits calculated as per the ISO 13616 standard
            ' 24 	24 	alpha & num 	Account Number
            If Len(P_Iban) <> 28 Then GoTo errore
            P_Cin = Mid(P_Iban, 3, 2)

        End If

        If Left(P_Iban, 2) = "CM" Then
            'CAMERUN
            ' 2 	2 	alpha (must be CM) 	ISO 3166-1 alpha-2 country code
            ' 2 	2 	num 	Check digits calculated as per the ISO 13616 standard
            ' 23 	23 	alpha & num 	Account Number
            If Len(P_Iban) <> 27 Then GoTo errore
            P_Cin = Mid(P_Iban, 3, 2)

        End If
        If Left(P_Iban, 2) = "BV" Then
            'ISOLA BOUVET
            ' 2 	2 	alpha (must be BV) 	ISO 3166-1 alpha-2 country code
            ' 2 	2 	num 	Check digits calculated as per the ISO 13616 standard
            ' 21 	21 	alpha & num 	Account Number
            If Len(P_Iban) <> 25 Then GoTo errore
            P_Cin = Mid(P_Iban, 3, 2)

        End If

        If Left(P_Iban, 2) = "DJ" Then
            ' GIBUTI 
            ' 2 	2 	alpha (must be DJ) 	ISO 3166-1 alpha-2 country code
            ' 2 	2 	num 	Check digits calculated as per the ISO 13616 standard
            ' 23 	23 	alpha & num 	Account Number
            If Len(P_Iban) <> 27 Then GoTo errore
            P_Cin = Mid(P_Iban, 3, 2)

        End If
        If Left(P_Iban, 2) = "DZ" Then
            'ALGERIA
            ' 2 	2 	alpha (must be DZ) 	ISO 3166-1 alpha-2 country code
            ' 2 	2 	num 	Check digits calculated as per the ISO 13616 standard
            ' 20 	20 	num 	Account Number
            If Len(P_Iban) <> 26 Then GoTo errore
            P_Cin = Mid(P_Iban, 3, 2)
        End If
        If Left(P_Iban, 2) = "GA" Then
            'Gabon
            ' 2 	2 	alpha (must be GA) 	ISO 3166-1 alpha-2 country code
            ' 2 	2 	num 	Check digits calculated as per the ISO 13616 standard
            ' 5 	5 	num 	Establishment code
            ' 5 	5 	num 	Account code
            ' 11 	11 	alpha & num 	Account Number
            If Len(P_Iban) <> 27 Then GoTo errore
            P_Cin = Mid(P_Iban, 3, 2)

        End If
        If Left(P_Iban, 2) = "GQ" Then
            ' Guinea Equatoriale
            ' 2 	2 	alpha (must be GQ) 	ISO 3166-1 alpha-2 country code
            ' 2 	2 	num 	Check digits calculated as per the ISO 13616 standard
            ' 23 	23 	alpha & num 	Account Number

            If Len(P_Iban) <> 27 Then GoTo errore
            P_Cin = Mid(P_Iban, 3, 2)
        End If
        If Left(P_Iban, 2) = "GW" Then

            ' GUINEA-BISSAU
            ' 2 	2 	alpha (must be GW) 	ISO 3166-1 alpha-2 country code
            ' 2 	2 	num 	Check digits calculated as per the ISO 13616 standard
            ' 21 	21 	alpha & num 	Account Number
            'giusto
            If Len(P_Iban) <> 25 Then GoTo errore
            P_Cin = Mid(P_Iban, 3, 2)


        End If
        If Left(P_Iban, 2) = "HN" Then
            ' HONDURAS
            ' 2 	2 	alpha (must be HN) 	ISO 3166-1 alpha-2 country code
            ' 2 	2 	num 	Check digits calculated as per the ISO 13616 standard
            ' 2 	2 	alpha 	National check digits
            ' 24 	24 	alpha & num can contain interspersed spaces 	Account Number - up to 24 characters
            If Len(P_Iban) <> 28 Then GoTo errore
            P_Cin = Mid(P_Iban, 3, 2)

        End If
        If Left(P_Iban, 2) = "IQ" Then
            'IRAQ
            ' 2 	2 	alpha (must be IQ) 	ISO 3166-1 alpha-2 country code
            ' 2 	2 	num 	Check digits calculated as per the ISO 13616 standard
            ' 19 	19 	12 digit Unique Number, prefixed by 3 character currency coding - IQD
            'giusto
            If Len(P_Iban) <> 23 Then GoTo errore
            P_Cin = Mid(P_Iban, 3, 2)

        End If
        If Left(P_Iban, 2) = "IR" Then
            ' IRAN 
            ' 2 	2 	alpha (must be IR) 	ISO 3166-1 alpha-2 country code
            ' 2 	2 	num 	Check digits calculated as per the ISO 13616 standard
            ' 22 	22 	num 	Account Number
            If Len(P_Iban) <> 26 Then GoTo errore
            P_Cin = Mid(P_Iban, 3, 2)

        End If
        If Left(P_Iban, 2) = "KM" Then
            ' Comorres
            ' 2 	2 	alpha (must be KM) 	ISO 3166-1 alpha-2 country code
            ' 2 	2 	num 	Check digits calculated as per the ISO 13616 standard
            ' 23 	23 	alpha & num 	Account Number

            If Len(P_Iban) <> 27 Then GoTo errore
            P_Cin = Mid(P_Iban, 3, 2)

        End If
        If Left(P_Iban, 2) = "MA" Then
            ' MAROCCO
            ' 2 	2 	alpha (must be MA) 	ISO 3166-1 alpha-2 country code
            ' 2 	2 	num 	Check digits calculated as per the ISO 13616 standard
            ' 24 	24 	num 	Account Number
            If Len(P_Iban) <> 28 Then GoTo errore
            P_Cin = Mid(P_Iban, 3, 2)

        End If
        If Left(P_Iban, 2) = "MG" Then
            ' MADAGASCAR
            ' 2 	2 	alpha (must be MG) 	ISO 3166-1 alpha-2 country code
            ' 2 	2 	num 	Check digits calculated as per the ISO 13616 standard
            ' 23 	23 	num 	Account Number
            If Len(P_Iban) <> 27 Then GoTo errore
            P_Cin = Mid(P_Iban, 3, 2)

        End If

        If Left(P_Iban, 2) = "ML" Then
            'MALI'
            ' 2 	2 	alpha (must be ML) 	ISO 3166-1 alpha-2 country code
            ' 2 	2 	num 	Check digits calculated as per the ISO 13616 standard
            ' 4 	4 	num 	BANK CODE
            ' 1 	1 	num 	Branch Code
            ' 11 	11 	num 	Account Number
            ' 2 	2 	num 	National check digits
            If Len(P_Iban) <> 24 Then GoTo errore
            P_Cin = Mid(P_Iban, 3, 2)


        End If
        If Left(P_Iban, 2) = "MZ" Then
            '  MOZAMBICO
            ' 2 	2 	alpha (must be MZ) 	ISO 3166-1 alpha-2 country code
            ' 2 	2 	num 	Check digits calculated as per the ISO 13616 standard
            ' 21 	21 	num 	Account Number
            If Len(P_Iban) <> 25 Then GoTo errore
            P_Cin = Mid(P_Iban, 3, 2)

        End If
        If Left(P_Iban, 2) = "NE" Then
            ' NIGER
            ' 2 	2 	alpha (must be NE) 	ISO 3166-1 alpha-2 country code
            ' 2 	2 	num 	Check digits calculated as per the ISO 13616 standard
            ' 24 	24 	alpha & num 	Account Number
            If Len(P_Iban) <> 28 Then GoTo errore
            P_Cin = Mid(P_Iban, 3, 2)

        End If
        If Left(P_Iban, 2) = "NI" Then
            ' NICARAGUA
            ' 2 	2 	alpha (must be NI) 	ISO 3166-1 alpha-2 country code
            ' 2 	2 	num 	Check digits calculated as per the ISO 13616 standard
            ' 4 	4 	alpha 	Determines the bank that is servicing the account
            ' 20 	20 	num 	Account Number
            ' 6 	6 	alpha Account settlement currency digits.
            If Len(P_Iban) <> 32 Then GoTo errore
            P_Cin = Mid(P_Iban, 3, 2)


        End If
        If Left(P_Iban, 2) = "PS" Then
            ' PALESTINA
            ' 2 	2 	alpha (must be PS) 	ISO 3166-1 alpha-2 country code
            ' 2 	2 	num 	Check digits calculated as per the ISO 13616 standard
            ' 25 	25 	num 	Account Number
            If Len(P_Iban) <> 29 Then GoTo errore
            P_Cin = Mid(P_Iban, 3, 2)

        End If
        If Left(P_Iban, 2) = "SC" Then
            ' SEYCHELLES 
            ' 2 	2 	alpha (must be SC) 	ISO 3166-1 alpha-2 country code
            ' 2 	2 	num 	Check digits calculated as per the ISO 13616 standard
            ' 4 	4 	alpha 	Determines the bank that is servicing the account
            ' 20 	30 	Account Number - Unique reference and numbering scheme managed by SIBAA (Seychelles International Business Authority and Agency)
            If Len(P_Iban) <> 31 Then GoTo errore
            P_Cin = Mid(P_Iban, 3, 2)

        End If

        If Left(P_Iban, 2) = "TD" Then
            ' CIAD
            ' 2 	2 	alpha (must be TD) 	ISO 3166-1 alpha-2 country code
            ' 2 	2 	num 	Check digits calculated as per the ISO 13616 standard
            ' 23 	23 	alpha & num 	Account Number
            If Len(P_Iban) <> 27 Then GoTo errore
            P_Cin = Mid(P_Iban, 3, 2)

        End If
        If Left(P_Iban, 2) = "TG" Then
            ' TOGO
            ' 2 	2 	alpha (must be TG) 	ISO 3166-1 alpha-2 country code
            ' 2 	2 	num 	Check digits calculated as per the ISO 13616 standard
            ' 5 	5 	num 	Banking Establishment Code
            ' 5 	5 	num 	Office Code
            ' 13 	13 	alpha & num 	Account Number
            ' 2 	2 	num ( leading 0) 	Account Key

            If Len(P_Iban) <> 28 Then GoTo errore
            P_Cin = Mid(P_Iban, 3, 2)

        End If

        ' Reached for every IBAN that passed its country's check, and also for any unlisted
        ' prefix.
        VerificaIban = True
        Exit Function
' Reached only from a length check. No part was assigned before the jump, so all parts are empty.
' The message shows the IBAN after the outer trim.
errore:
        VerificaIban = False
        Errore = True
        MsgBox(P_Iban + vbCrLf + "Lunghezza IBAN Sbagliata !!!!")
    End Function
    ''' <summary>
    ''' Writes a bank account's IBAN and codes to its BancheSedi row. It then copies them into the
    ''' three payment batch tables for every row with IdBanca = C_Banca. Run VerificaIban on MioIban
    ''' first: the ABI, CAB and account pushes below are guarded by its P_ fields.
    ''' </summary>
    Public Sub AggiornaDistinte(ByVal C_Banca As Double, ByVal MioIban As String, ByVal MIOabi As String, ByVal MIOCab As String, ByVal MIOcin As String, ByVal C_CCorr As String)
        Dim rs As ADODB.Recordset
        sql = "Select * from Banchesedi"
        sql = sql & vbCrLf & " where  IdConto=" & C_Banca
        rs = rrcd1
        ' Keyset cursor with pessimistic locking, so the fields can be set and written back with
        ' Update. The sub expects a BancheSedi row for C_Banca. With none, setting the fields
        ' fails before any batch table is touched, and there is no handler here.
        rs.Open(sql, cn, 1, 2)
        rs.Fields("Iban").Value = MioIban
        rs.Fields("Cin").Value = MIOcin
        rs.Fields("Abi").Value = MIOabi
        rs.Fields("Cab").Value = MIOCab
        rs.Fields("Ccorrente").Value = C_CCorr
        rs.Update()
        rs.Close()
        rs = Nothing
        ' Single quotes are doubled so the value stays inside the SQL string literal. The IBAN is
        ' pushed into the three tables in every case; the other codes only when present.
        sql = "UPDATE  FornitoriPreparaPagamentiManServer SET MIOIban='" & Replace(MioIban, "'", "''") & "'"
        sql = sql & vbCrLf & " where  IdBanca=" & C_Banca
        cn.Execute(sql)
        sql = "UPDATE  PagamentiDistintaDefinitiva SET MIOIban='" & Replace(MioIban, "'", "''") & "'"
        sql = sql & vbCrLf & " where  IdBanca=" & C_Banca
        cn.Execute(sql)
        sql = "UPDATE  FornitoriEmettiPagamenti SET MIOIban='" & Replace(MioIban, "'", "''") & "'"
        sql = sql & vbCrLf & " where  IdBanca=" & C_Banca
        cn.Execute(sql)
        ' The guard is the module's P_Abi from the last VerificaIban call, not the MIOabi
        ' parameter, but the value written is MIOabi. The CAB and account blocks below follow the
        ' same pattern with P_Cab and P_CCorr.
        If Not IsNt(P_Abi) Then


            sql = "UPDATE  FornitoriPreparaPagamentiManServer SET MioABI='" & Replace(MIOabi, "'", "''") & "'"
            sql = sql & vbCrLf & " where  IdBanca=" & C_Banca
            cn.Execute(sql)
            sql = "UPDATE  PagamentiDistintaDefinitiva SET MioABI='" & Replace(MIOabi, "'", "''") & "'"
            sql = sql & vbCrLf & " where  IdBanca=" & C_Banca
            cn.Execute(sql)
            sql = "UPDATE  FornitoriEmettiPagamenti SET MioABI='" & Replace(MIOabi, "'", "''") & "'"
            sql = sql & vbCrLf & " where  IdBanca=" & C_Banca
            cn.Execute(sql)
        End If
        If Not IsNt(P_Cab) Then
            sql = "UPDATE  FornitoriPreparaPagamentiManServer SET MioCab='" & Replace(MIOCab, "'", "''") & "'"
            sql = sql & vbCrLf & " where  IdBanca=" & C_Banca
            cn.Execute(sql)
            sql = "UPDATE  PagamentiDistintaDefinitiva SET MIOCab='" & Replace(MIOCab, "'", "''") & "'"
            sql = sql & vbCrLf & " where  IdBanca=" & C_Banca
            cn.Execute(sql)
            sql = "UPDATE  FornitoriEmettiPagamenti SET MIOCab='" & Replace(MIOCab, "'", "''") & "'"
            sql = sql & vbCrLf & " where  IdBanca=" & C_Banca
            cn.Execute(sql)
        End If
        If Not IsNt(P_CCorr) Then
            sql = "UPDATE  FornitoriPreparaPagamentiManServer SET MioCCorrente='" & Replace(C_CCorr, "'", "''") & "'"
            sql = sql & vbCrLf & " where  IdBanca=" & C_Banca
            cn.Execute(sql)
            sql = "UPDATE  PagamentiDistintaDefinitiva SET MioCCorrente='" & Replace(C_CCorr, "'", "''") & "'"
            sql = sql & vbCrLf & " where  IdBanca=" & C_Banca
            cn.Execute(sql)
            sql = "UPDATE  FornitoriEmettiPagamenti SET MioCCorrente='" & Replace(C_CCorr, "'", "''") & "'"
            sql = sql & vbCrLf & " where  IdBanca=" & C_Banca
            cn.Execute(sql)
        End If
        ' Unlike the three blocks above, the CIN push is guarded by its own parameter.
        If Not IsNt(MIOcin) Then
            sql = "UPDATE  FornitoriPreparaPagamentiManServer SET MIOcin='" & Replace(MIOcin, "'", "''") & "'"
            sql = sql & vbCrLf & " where  IdBanca=" & C_Banca
            cn.Execute(sql)
            sql = "UPDATE  PagamentiDistintaDefinitiva SET MIOcin='" & Replace(MIOcin, "'", "''") & "'"
            sql = sql & vbCrLf & " where  IdBanca=" & C_Banca
            cn.Execute(sql)
            sql = "UPDATE  FornitoriEmettiPagamenti SET MIOcin='" & Replace(MIOcin, "'", "''") & "'"
            sql = sql & vbCrLf & " where  IdBanca=" & C_Banca
            cn.Execute(sql)
        End If
    End Sub
    ''' <summary>
    ''' Prints the payment batch with the given number. It does this by putting the query into a
    ''' database view that the Access report reads. P_Sepa chooses both the row filter and the
    ''' report, so the two always match.
    ''' </summary>
    Public Sub StampaDistinta(ByRef numero As Double)

        sql = " SELECT "
        sql = sql & vbCrLf & "*"
        sql = sql & vbCrLf & "FROM         "
        sql = sql & vbCrLf & "EmettiPagamenti "
        sql = sql & vbCrLf & "where "
        sql = sql & vbCrLf & "NumeroDistinta = " & numero
        If P_Sepa Then
            sql = sql & vbCrLf & "AND Sepa = 1"
        Else
            sql = sql & vbCrLf & "AND Sepa = 0"
        End If
        ' Only rows marked for issue are printed.
        sql = sql & vbCrLf & "AND Emetti = 1"
        ' The view may not exist yet, so a failing drop is ignored. This On Error Resume Next
        ' stays in force for the rest of the sub, so a failing create or report call is skipped
        ' silently too.
        On Error Resume Next

        EseguiSqlComm("drop view Estrazionepagamentidistinta ")
        On Error Resume Next

        ' The view has a fixed name, so the report always reads whichever batch was last put into
        ' it.
        EseguiSqlComm("create view [Estrazionepagamentidistinta] as (" & sql & ")")

        If P_Sepa Then
            AccessReport(Percorso_db, "DistintaPagamentiStampa", 2)
        Else
            AccessReport(Percorso_db, "DistintaPagamentiStampaVal", 2)
        End If
    End Sub

    ''' <summary>
    ''' True only when the account has a BancheSedi row with currency id 1001 whose state is flagged
    ''' Sepa = 1 in Stati. No such row, or a query error, leaves it False.
    ''' </summary>
    Public Function F_Sepa(ByVal C_conto As Double) As Boolean
        Dim rs As ADODB.Recordset
        F_Sepa = False
        If IsNt(C_conto) Then Exit Function
        F_Sepa = False
        On Error GoTo errore
        sql = "SELECT "
        sql = sql & vbCrLf & "C.idconto, Bs.idValuta "
        sql = sql & vbCrLf & "from "
        sql = sql & vbCrLf & "conti C"
        sql = sql & vbCrLf & "INNER JOIN BancheSedi BS on C.idConto=BS.idConto "
        sql = sql & vbCrLf & "where C.idconto =" & C_conto
        ' Both conditions narrow the same join. An account whose bank row has another currency is
        ' not SEPA even if its state is flagged.
        sql = sql & vbCrLf & "and BS.IdValuta=" & 1001
        '*** 20/04/2017
        sql = sql & vbCrLf & "and EXISTS ( SELECT IdStato From Stati Where IdStato = BS.IdStato and Sepa=1)"


        rs = New ADODB.Recordset
        With rs
            .Open(sql, cn, 1, 3)
            ' One matching row is enough. The fields read are not used.
            If Not .EOF Then
                F_Sepa = True
            Else
                F_Sepa = False
            End If
            .Close()
        End With
        Exit Function
' The error is shown and not passed to the caller, so callers always get a Boolean.
errore:
        MsgBox(Err.Description)
        Resume Next
    End Function
    ''' <summary>
    ''' Returns the currency id of the account's bank row. It returns 0 when the id is empty, when
    ''' no row exists, or when the currency is NULL; the NULL case also shows a message.
    ''' </summary>
    Public Function F_ValutaBanca(ByVal C_conto As Double) As Double
        Dim rs As ADODB.Recordset
        F_ValutaBanca = 0
        If IsNt(C_conto) Then Exit Function
        On Error GoTo errore
        sql = "SELECT "
        sql = sql & vbCrLf & "C.idconto, Bs.idValuta "
        sql = sql & vbCrLf & "from "
        sql = sql & vbCrLf & "conti C"
        sql = sql & vbCrLf & "INNER JOIN BancheSedi BS on C.idConto=BS.idConto "
        sql = sql & vbCrLf & "where C.idconto =" & C_conto
        rs = New ADODB.Recordset
        With rs
            .Open(sql, cn, 1, 3)
            ' With more than one BancheSedi row for the account, the first one returned is used.
            ' The query has no ORDER BY, so which row that is is not defined.
            If Not .EOF Then
                If Not IsDBNull(.Fields("idValuta").Value) Then
                    F_ValutaBanca = CDbl(.Fields("idValuta").Value)
                Else
                    MsgBox("Currency is missing !!!)")
                End If
            End If
            .Close()
        End With

        Exit Function
' The error is shown and the function continues, so a failed query gives 0 rather than an
' exception.
errore:
        MsgBox(Err.Description)
        Resume Next
    End Function

End Module
