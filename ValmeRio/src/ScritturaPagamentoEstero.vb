' Builds the fixed-width text lines of a foreign payment flow, one 120-character line per record.
' Each record kind is a structure of Char arrays whose widths add up to 120, except TPGEP6R, which
' adds up to 74 and is padded. A caller fills the module-level instance of a structure and then
' calls AggiungiPagamentoEstero with the record's name. That method joins the arrays in
' declaration order into ScritturaRiba.Riga, passes the line to GestioneTxt.AggiungiTesto and
' reports any length other than 120 in a message box. CreaPagamentoEstero opens a StreamWriter on
' the target path and keeps it in ApriDbSede.objStreamWriter, and InserisciRigaPag writes a label
' and a line into consecutive Excel rows through the counter K, which AggiungiPagamentoEstero sets
' back to zero on each call.
Imports System.IO
Imports System.Runtime.InteropServices

''' <summary>
''' The record instances below are module-level, so their arrays keep their contents between calls:
''' a field that is not reassigned before the next record of the same kind is written out again with
''' its old characters.
''' </summary>
Module ScritturaPagamentoEstero

#Region "TP.Record identificativo dei Mittente"


    ''' <summary>
    ''' Sender identification record. Its widths in declaration order are 1, 2, 5, 5, 6, 20, 6, 59,
    ''' 1, 1, 5, 4 and 5, totalling 120. The StructLayout, MarshalAs and VBFixedString attributes
    ''' are not consulted when the arrays are assigned or joined in this module, so each array's
    ''' real length is what lands in the line. The caller must therefore assign exactly the stated
    ''' number of characters, blanks included, to every field.
    ''' </summary>
    <StructLayout(LayoutKind.Sequential)>
    Structure TPGEPEGR

        'Posizioni da 001 a 001
        <MarshalAs(UnmanagedType.ByValArray, sizeconst:=1), VBFixedString(1)>
        Dim Fill1PE() As Char '1

        'Posizioni da 002 a 003
        <MarshalAs(UnmanagedType.ByValArray, sizeconst:=2), VBFixedString(2)>
        Dim TipoRPE() As Char '2

        'Posizioni da 004 a 008
        <MarshalAs(UnmanagedType.ByValArray, sizeconst:=5), VBFixedString(5)>
        Dim SIAMittentePE() As Char '5

        'Posizioni da 009 a 013
        <MarshalAs(UnmanagedType.ByValArray, sizeconst:=5), VBFixedString(5)>
        Dim ABIOrdPE() As Char '5

        'Posizioni da 014 a 019
        <MarshalAs(UnmanagedType.ByValArray, sizeconst:=6), VBFixedString(6)>
        Dim DataDoc() As Char '6

        'Posizioni da 020 a 039
        <MarshalAs(UnmanagedType.ByValArray, sizeconst:=20), VBFixedString(20)>
        Dim NomeDoc() As Char '20

        'Posizioni da 040 a 045
        <MarshalAs(UnmanagedType.ByValArray, sizeconst:=6), VBFixedString(6)>
        Dim RifPEPE() As Char '6 

        'Posizioni da 046 a 104
        <MarshalAs(UnmanagedType.ByValArray, sizeconst:=59), VBFixedString(59)>
        Dim Fill2PE() As Char '59

        'Posizioni da 105 a 105
        <MarshalAs(UnmanagedType.ByValArray, sizeconst:=1), VBFixedString(1)>
        Dim TipoFlusso() As Char '1

        'Posizioni da 106 a 106
        <MarshalAs(UnmanagedType.ByValArray, sizeconst:=1), VBFixedString(1)>
        Dim Qualificatore() As Char '1

        'Posizioni da 107 a 111
        <MarshalAs(UnmanagedType.ByValArray, sizeconst:=5), VBFixedString(5)>
        Dim BancaVeicolatore() As Char '5

        'Posizioni da 112 a 115
        <MarshalAs(UnmanagedType.ByValArray, sizeconst:=4), VBFixedString(4)>
        Dim Fill3PE() As Char '4

        'Posizioni da 116 a 120
        <MarshalAs(UnmanagedType.ByValArray, sizeconst:=5), VBFixedString(5)>
        Dim Fill4PE() As Char '5


    End Structure
    ''' <summary>
    ''' Working instance read by the "TPGEPEG" case. Its arrays are Nothing until assigned, and New
    ''' String over a Nothing Char array yields an empty string, so an unassigned field silently
    ''' drops its whole width from the line.
    ''' </summary>
    Public TPGEPEG As TPGEPEGR
    ''' <summary>
    ''' Array of the same record type. AggiungiPagamentoEstero reads only TPGEPEG, so an element
    ''' stored here reaches the output only once it has been copied into TPGEPEG before the call.
    ''' </summary>
    Public TPGEPEGA() As TPGEPEGR
#End Region

#Region "TP.Record di testa di messaggio. -H1-"


    ''' <summary>
    ''' Message header record. Adding the widths in order puts NrProgrH1 at 4-10, UNH_0065H1 at
    ''' 11-16, UNH_0052 at 17-19, UNH_0054 at 20-22, UNH_0051 at 23-24, Flag1H1 at 25-27,
    ''' UniqnrPaymH1 at 28-61, Fill2H1 at 62, Flag2H1 at 63-64, DTM_2379H1 at 65-67 and DataEmPagH1
    ''' at 68-75. The sequence continues in the same way to CheckKeyH1 at 116-120, for a total of
    ''' 120. The "TPGEH1" case joins the fields in this same order, so the offsets follow from the
    ''' widths alone.
    ''' </summary>
    <StructLayout(LayoutKind.Sequential)>
    Structure TPGEH1R


        'Posizioni da 001 a 001
        <MarshalAs(UnmanagedType.ByValArray, sizeconst:=1), VBFixedString(1)>
        Dim Fill1H1() As Char '1

        'Posizioni da 002 a 003
        <MarshalAs(UnmanagedType.ByValArray, sizeconst:=2), VBFixedString(2)>
        Dim TipoRH1() As Char '2

        'Posizioni da 004 a 010
        <MarshalAs(UnmanagedType.ByValArray, sizeconst:=7), VBFixedString(7)>
        Dim NrProgrH1() As Char '7

        'Posizioni da 011 a 016
        '   SG2 - posizioni 15-26
        '       posizioni 15-17
        <MarshalAs(UnmanagedType.ByValArray, sizeconst:=6), VBFixedString(6)>
        Dim UNH_0065H1() As Char '6

        '       posizioni 18-20
        <MarshalAs(UnmanagedType.ByValArray, sizeconst:=3), VBFixedString(3)>
        Dim UNH_0052() As Char '3

        '       posizioni 21-23
        <MarshalAs(UnmanagedType.ByValArray, sizeconst:=3), VBFixedString(3)>
        Dim UNH_0054() As Char '3

        '       posisizoni 24-25
        <MarshalAs(UnmanagedType.ByValArray, sizeconst:=2), VBFixedString(2)>
        Dim UNH_0051() As Char '2

        '       posizioni 26
        <MarshalAs(UnmanagedType.ByValArray, sizeconst:=3), VBFixedString(3)>
        Dim Flag1H1() As Char '3

        'Posizioni da 027 a 060
        <MarshalAs(UnmanagedType.ByValArray, sizeconst:=34), VBFixedString(34)>
        Dim UniqnrPaymH1() As Char '34

        'Posizioni da 061 a 061
        <MarshalAs(UnmanagedType.ByValArray, sizeconst:=1), VBFixedString(1)>
        Dim Fill2H1() As Char '1

        '   SG3 - Posizioni da 62 a 135
        'Posizioni da 062 a 063
        <MarshalAs(UnmanagedType.ByValArray, sizeconst:=2), VBFixedString(2)>
        Dim Flag2H1() As Char '2

        '       Dtm - data/ora/periodo
        'Posizioni da 064 a 066
        <MarshalAs(UnmanagedType.ByValArray, sizeconst:=3), VBFixedString(3)>
        Dim DTM_2379H1() As Char '3

        'Posizioni da 067 a 074
        <MarshalAs(UnmanagedType.ByValArray, sizeconst:=8), VBFixedString(8)>
        Dim DataEmPagH1() As Char '8

        'Posizioni da 075 a 077
        <MarshalAs(UnmanagedType.ByValArray, sizeconst:=3), VBFixedString(3)>
        Dim FormData1H1() As Char '3

        'Posizioni da 078 a 080
        <MarshalAs(UnmanagedType.ByValArray, sizeconst:=3), VBFixedString(3)>
        Dim Flag3H1() As Char '3

        '       Dtm - data/ora/periodo
        'Posizioni da 081 a 088
        <MarshalAs(UnmanagedType.ByValArray, sizeconst:=8), VBFixedString(8)>
        Dim DataEsecuzH1() As Char '8

        'Posizioni da 089 a 091
        <MarshalAs(UnmanagedType.ByValArray, sizeconst:=3), VBFixedString(3)>
        Dim FormData2H1() As Char '3

        'Posizioni da 092 a 094
        <MarshalAs(UnmanagedType.ByValArray, sizeconst:=3), VBFixedString(3)>
        Dim Flag4H1() As Char '3

        '       Dtm - data/ora/periodo
        'Posizioni da 095 a 102
        <MarshalAs(UnmanagedType.ByValArray, sizeconst:=8), VBFixedString(8)>
        Dim DataValBenH1() As Char '8

        'Posizioni da 103 a 105
        <MarshalAs(UnmanagedType.ByValArray, sizeconst:=3), VBFixedString(3)>
        Dim FormData3H1() As Char '3

        'Posizioni da 106 a 108
        <MarshalAs(UnmanagedType.ByValArray, sizeconst:=3), VBFixedString(3)>
        Dim TipoTransH1() As Char '3

        'Posizioni da 109 a 111
        <MarshalAs(UnmanagedType.ByValArray, sizeconst:=3), VBFixedString(3)>
        Dim CeanPaymH1() As Char '3

        'Posizioni da 112 a 114
        <MarshalAs(UnmanagedType.ByValArray, sizeconst:=3), VBFixedString(3)>
        Dim Fill3H1() As Char '3

        'Posizioni da 115 a 119
        <MarshalAs(UnmanagedType.ByValArray, sizeconst:=5), VBFixedString(5)>
        Dim CheckKeyH1() As Char '5

    End Structure

    ''' <summary>
    ''' Instance joined by the "TPGEH1" case. Each of its three date fields is 8 characters wide, so
    ''' a date written in a shorter form must be padded by the caller to keep every later field in
    ''' place.
    ''' </summary>
    Public TPGEH1 As TPGEH1R
    Public TPGEH1A() As TPGEH1R
#End Region

#Region "TP.Record spese"


    ''' <summary>
    ''' Charges record. Its widths are 1, 2, 7, 3, 3, 5, 3, 3, 17, 1 and 75, totalling 120, so
    ''' CCorrOneriP0 sits at 28-44, CInOneriP0 at 45 and the filler covers 46-120.
    ''' </summary>
    <StructLayout(LayoutKind.Sequential)>
    Structure TPGEP0R


        'Posizioni da 001 a 001
        <MarshalAs(UnmanagedType.ByValArray, sizeconst:=1), VBFixedString(1)>
        Dim Fill1P0() As Char '1

        'Posizioni da 002 a 003
        <MarshalAs(UnmanagedType.ByValArray, sizeconst:=2), VBFixedString(2)>
        Dim TipoRP0() As Char '2

        'Posizioni da 004 a 010
        <MarshalAs(UnmanagedType.ByValArray, sizeconst:=7), VBFixedString(7)>
        Dim NrProgrP0() As Char '7

        'Posizioni da 011 a 013
        <MarshalAs(UnmanagedType.ByValArray, sizeconst:=3), VBFixedString(3)>
        Dim FormaPagP0() As Char '3

        'Posizioni da 014 a 016
        <MarshalAs(UnmanagedType.ByValArray, sizeconst:=3), VBFixedString(3)>
        Dim OneriToP0() As Char '3

        'Posizioni da 017 a 021
        <MarshalAs(UnmanagedType.ByValArray, sizeconst:=5), VBFixedString(5)>
        Dim CABAddOneriP0() As Char '5

        'Posisizini da 022 a 024
        <MarshalAs(UnmanagedType.ByValArray, sizeconst:=3), VBFixedString(3)>
        Dim FCA_1131P0() As Char '3

        'Posisizini da 025 a 027
        <MarshalAs(UnmanagedType.ByValArray, sizeconst:=3), VBFixedString(3)>
        Dim FCA_3055P0() As Char '3

        'Posisizini da 028 a 044
        <MarshalAs(UnmanagedType.ByValArray, sizeconst:=17), VBFixedString(17)>
        Dim CCorrOneriP0() As Char '17

        'Posisizini da 045 a 045
        <MarshalAs(UnmanagedType.ByValArray, sizeconst:=1), VBFixedString(1)>
        Dim CInOneriP0() As Char '1

        'Posizioni dal 046 a 120
        <MarshalAs(UnmanagedType.ByValArray, sizeconst:=75), VBFixedString(75)>
        Dim Fill2P0() As Char '75

    End Structure

    ''' <summary>
    ''' Instance joined by the "TPGEP0" case.
    ''' </summary>
    Public TPGEP0 As TPGEP0R
    ''' <summary>
    ''' Array of TPGEP0R. Its name is TPGE10A rather than following the TPGEP0 pattern, so search
    ''' for that name when tracing stored charges records.
    ''' </summary>
    Public TPGE10A() As TPGEP0R
#End Region

#Region "TP.Record valuta di pagamento"


    ''' <summary>
    ''' Payment currency record, with widths totalling 120. The derived positions are ImpPagP1
    ''' 14-31, CurrPagP1 32-34, CUX_67P1 35-37, CurrCCDebitoP1 38-40, ExchRateP1 41-52, CUX_68P1
    ''' 53-55, CurrCCCreditoP1 56-58, ExchRateFixP1 59-70, Fill2P1 71-81, RFF_1153P1 82-84, RFF_1154
    ''' 85-119 and Fill3P1 at 120. Amounts and rates are plain characters here, so any zero filling,
    ''' sign or decimal placement must already be in the arrays. An amount of 18 characters fills
    ''' ImpPagP1 exactly, while a shorter one shifts every later field.
    ''' </summary>
    <StructLayout(LayoutKind.Sequential)>
    Structure TPGEP1R


        'Posizioni da 001 a 001
        <MarshalAs(UnmanagedType.ByValArray, sizeconst:=1), VBFixedString(1)>
        Dim Fill1P1() As Char '1

        'Posizioni da 002 a 003
        <MarshalAs(UnmanagedType.ByValArray, sizeconst:=2), VBFixedString(2)>
        Dim TipoRP1() As Char '2

        'Posizioni da 004 a 010
        <MarshalAs(UnmanagedType.ByValArray, sizeconst:=7), VBFixedString(7)>
        Dim NrProgrP1() As Char '7

        'Posizioni da 011 a 013
        '   SG18 - Posizioni da 11 a 30
        '       MOA - Importo pagamento - 1-28
        ' 011 a 013
        <MarshalAs(UnmanagedType.ByValArray, sizeconst:=3), VBFixedString(3)>
        Dim MOA_5025P1() As Char '3

        'Posizioni da 014 a 031
        <MarshalAs(UnmanagedType.ByValArray, sizeconst:=18), VBFixedString(18)>
        Dim ImpPagP1() As Char '18


        'Posizioni da 032 a 034
        '   CUX - Qual monetario  - 29-31
        '       CUX - Qualif monetario - 32034
        <MarshalAs(UnmanagedType.ByValArray, sizeconst:=3), VBFixedString(3)>
        Dim CurrPagP1() As Char '3

        'Posizioni da 035 a 037
        <MarshalAs(UnmanagedType.ByValArray, sizeconst:=3), VBFixedString(3)>
        Dim CUX_67P1() As Char '3

        'Posizioni da 038 a 040
        <MarshalAs(UnmanagedType.ByValArray, sizeconst:=3), VBFixedString(3)>
        Dim CurrCCDebitoP1() As Char '3

        'Posizioni da 041 a 052
        <MarshalAs(UnmanagedType.ByValArray, sizeconst:=12), VBFixedString(12)>
        Dim ExchRateP1() As Char '12

        'Posizioni da 053 a 055
        <MarshalAs(UnmanagedType.ByValArray, sizeconst:=3), VBFixedString(3)>
        Dim CUX_68P1() As Char '3

        'Posizioni da 056 a 058
        <MarshalAs(UnmanagedType.ByValArray, sizeconst:=3), VBFixedString(3)>
        Dim CurrCCCreditoP1() As Char '3

        'Posizioni da 059 a 070
        <MarshalAs(UnmanagedType.ByValArray, sizeconst:=12), VBFixedString(12)>
        Dim ExchRateFixP1() As Char '12

        'Posizioni da 071 a 081
        '   SG19 - posizioni 95-119
        '       RFF - riferimento - 1-3
        '           RFF / 1153 1-3
        '       Posissioni da 96 a 130
        <MarshalAs(UnmanagedType.ByValArray, sizeconst:=11), VBFixedString(11)>
        Dim Fill2P1() As Char '11

        'Posizioni da 082 a 084
        <MarshalAs(UnmanagedType.ByValArray, sizeconst:=3), VBFixedString(3)>
        Dim RFF_1153P1() As Char '3

        'Posizioni da 085 a 119
        <MarshalAs(UnmanagedType.ByValArray, sizeconst:=35), VBFixedString(35)>
        Dim RFF_1154() As Char '35

        'Posizioni da 120 a 120
        <MarshalAs(UnmanagedType.ByValArray, sizeconst:=1), VBFixedString(1)>
        Dim Fill3P1() As Char '1

    End Structure

    ''' <summary>
    ''' Instance joined by the "TPGEP1" case.
    ''' </summary>
    Public TPGEP1 As TPGEP1R
    Public TPGEP1A() As TPGEP1R
#End Region

#Region "TP.Record coordinate bancarie ordinante e beneficiario"


    ''' <summary>
    ''' Payer and beneficiary bank coordinates. The widths 1, 2, 7, 34, 11, 5, 34, 11 and 15 total
    ''' 120. A 27-character IBAN needs 7 trailing blanks in its 34-character array, and an
    ''' 8-character BIC needs 3; without them the beneficiary fields start early.
    ''' </summary>
    <StructLayout(LayoutKind.Sequential)>
    Structure TPGEPHR


        'Posizioni da 001 a 001
        <MarshalAs(UnmanagedType.ByValArray, sizeconst:=1), VBFixedString(1)>
        Dim Fill1PH() As Char '1

        'Posizioni da 002 a 003
        <MarshalAs(UnmanagedType.ByValArray, sizeconst:=2), VBFixedString(2)>
        Dim TipoRPH() As Char '2

        'Posizioni da 004 a 010
        <MarshalAs(UnmanagedType.ByValArray, sizeconst:=7), VBFixedString(7)>
        Dim NrProgrPH() As Char '7

        'Posizioni da 011 a 044
        <MarshalAs(UnmanagedType.ByValArray, sizeconst:=34), VBFixedString(34)>
        Dim IBANOrdinantePH() As Char '34

        'Posizioni da 045 a 055
        <MarshalAs(UnmanagedType.ByValArray, sizeconst:=11), VBFixedString(11)>
        Dim BICOrdinantePH() As Char '11

        'Posizioni da 056 a 060
        <MarshalAs(UnmanagedType.ByValArray, sizeconst:=5), VBFixedString(5)>
        Dim Fill2PH() As Char '5

        'Posizioni da 061 a 094
        <MarshalAs(UnmanagedType.ByValArray, sizeconst:=34), VBFixedString(34)>
        Dim IBANBenefPH() As Char '34

        'Posizioni da 095 a 105
        <MarshalAs(UnmanagedType.ByValArray, sizeconst:=11), VBFixedString(11)>
        Dim BICBenefPh() As Char '11

        'Posizioni da 106 a 120
        <MarshalAs(UnmanagedType.ByValArray, sizeconst:=15), VBFixedString(15)>
        Dim Fill3Ph() As Char '15

    End Structure

    ''' <summary>
    ''' Instance joined by the "TPGEPH" case.
    ''' </summary>
    Public TPGEPH As TPGEPHR
    Public TPGEPHA() As TPGEPHR
#End Region

#Region "TP.Record beneficiario di pagamento"


    ''' <summary>
    ''' Beneficiary bank record: a 3-character qualifier at 11-13, the bank name at 14-48, the bank
    ''' town at 49-83 and a 37-character filler at 84-120.
    ''' </summary>
    <StructLayout(LayoutKind.Sequential)>
    Structure TPGEP3R


        'Posizioni da 001 a 001
        <MarshalAs(UnmanagedType.ByValArray, sizeconst:=1), VBFixedString(1)>
        Dim Fill1P3() As Char '1

        'Posizioni da 002 a 003
        <MarshalAs(UnmanagedType.ByValArray, sizeconst:=2), VBFixedString(2)>
        Dim TipoRP3() As Char '2

        'Posizioni da 004 a 010
        <MarshalAs(UnmanagedType.ByValArray, sizeconst:=7), VBFixedString(7)>
        Dim NrProgrP3() As Char '7

        'Posizioni da 011 a 013
        '   SG18 - posizioni 11-30
        '       FII - Istituto finanziario - 1-3
        <MarshalAs(UnmanagedType.ByValArray, sizeconst:=3), VBFixedString(3)>
        Dim FII_3035P3() As Char '3

        'Posizioni da 014 a 048
        '       FII / NAD - 1-35
        '        Nome origine pagamento
        ' 014 a 048
        <MarshalAs(UnmanagedType.ByValArray, sizeconst:=35), VBFixedString(35)>
        Dim NomeBanP3() As Char '35

        'Posizioni da 049 a 083
        '       FII / NAD 36-70
        '        Citta origine pagamento
        ' 049 a 083
        <MarshalAs(UnmanagedType.ByValArray, sizeconst:=35), VBFixedString(35)>
        Dim SedeBancaP3() As Char '35

        'Posizioni da 084 a 120
        <MarshalAs(UnmanagedType.ByValArray, sizeconst:=37), VBFixedString(37)>
        Dim Fill2P3() As Char '37

    End Structure

    ''' <summary>
    ''' Instance joined by the "TPGEP3" case. Nothing here truncates, so a name longer than 35
    ''' characters has to be cut by the caller.
    ''' </summary>
    Public TPGEP3 As TPGEP3R
    Public TPGEP3A() As TPGEP3R
#End Region

#Region "TP.Record indirizzo ordinante pagamento "


    ''' <summary>
    ''' Payer address record: qualifier ViaBenP4 at 11-13, company name at 14-48, address at 49-83,
    ''' place at 84-115 and SIAOrdP4 at 116-120, totalling 120.
    ''' </summary>
    <StructLayout(LayoutKind.Sequential)>
    Structure TPGEP4R


        'Posizioni da 001 a 001
        <MarshalAs(UnmanagedType.ByValArray, sizeconst:=1), VBFixedString(1)>
        Dim Fill1P4() As Char '1

        'Posizioni da 002 a 003
        <MarshalAs(UnmanagedType.ByValArray, sizeconst:=2), VBFixedString(2)>
        Dim TipoRP4() As Char '2

        'Posizioni da 004 a 010
        <MarshalAs(UnmanagedType.ByValArray, sizeconst:=7), VBFixedString(7)>
        Dim NrProgrP4() As Char '7

        'Posizioni da 011 a 013
        '   SG18 - posizioni 11-88
        '       NAD - Indirizzo ordinante pagamento - 1-3
        ' 011 a 013
        <MarshalAs(UnmanagedType.ByValArray, sizeconst:=3), VBFixedString(3)>
        Dim ViaBenP4() As Char '3

        'Posizioni da 014 a 048
        '       FII / NAD 36-70
        '        Nome socetà ordinante
        ' 014 a 048
        <MarshalAs(UnmanagedType.ByValArray, sizeconst:=35), VBFixedString(35)>
        Dim NomeSocP4() As Char '35

        'Posizioni da 049 a 083
        <MarshalAs(UnmanagedType.ByValArray, sizeconst:=35), VBFixedString(35)>
        Dim IndirOrdP4() As Char '35

        'Posizioni da 084 a 115
        <MarshalAs(UnmanagedType.ByValArray, sizeconst:=32), VBFixedString(32)>
        Dim PiazzaOrdP4() As Char '32

        'Posiziooni 116+120
        '   NAD / 3207 - 86-88
        '   NAD / 3251 - 
        <MarshalAs(UnmanagedType.ByValArray, sizeconst:=5), VBFixedString(5)>
        Dim SIAOrdP4() As Char '5

    End Structure

    ''' <summary>
    ''' Instance joined by the "TPGEP4" case.
    ''' </summary>
    Public TPGEP4 As TPGEP4R
    Public TPGEP4A() As TPGEP4R
#End Region


#Region "TP.Record indirizzo beneficiario pagamento "


    ''' <summary>
    ''' Beneficiary address record. After the common 10-character prefix it has the same widths as
    ''' TPGEP4R (3, 35, 35, 32 and 5), so the payer and beneficiary address lines line up column for
    ''' column.
    ''' </summary>
    <StructLayout(LayoutKind.Sequential)>
    Structure TPGEP5R


        'Posizioni da 001 a 001
        <MarshalAs(UnmanagedType.ByValArray, sizeconst:=1), VBFixedString(1)>
        Dim Fill1P5() As Char '1

        'Posizioni da 002 a 003
        <MarshalAs(UnmanagedType.ByValArray, sizeconst:=2), VBFixedString(2)>
        Dim TipoRP5() As Char '2

        'Posizioni da 004 a 010
        <MarshalAs(UnmanagedType.ByValArray, sizeconst:=7), VBFixedString(7)>
        Dim NrProgrP5() As Char '7

        'Posizioni da 011 a 013
        '   SG18 - posizioni 11-88
        '       NAD - Indirizzo Beneficiario pagamento - 1-3
        ' 011 a 013
        <MarshalAs(UnmanagedType.ByValArray, sizeconst:=3), VBFixedString(3)>
        Dim ViaBenP5() As Char '3

        'Posizioni da 014 a 048
        '       FII / NAD - 36-70
        '        Nome Socetà beneficiario
        ' 014 a 048
        <MarshalAs(UnmanagedType.ByValArray, sizeconst:=35), VBFixedString(35)>
        Dim NomeSocBenP5() As Char '35


        'Posizioni da 049 a 083
        <MarshalAs(UnmanagedType.ByValArray, sizeconst:=35), VBFixedString(35)>
        Dim IndirBenP5() As Char '35

        'Posizioni da 084 a 115
        <MarshalAs(UnmanagedType.ByValArray, sizeconst:=32), VBFixedString(32)>
        Dim PiazzaBenP5() As Char '32

        'Posiziooni 116+120
        '   NAD / 3207 - 86-88
        '   NAD / 3251 - 
        <MarshalAs(UnmanagedType.ByValArray, sizeconst:=5), VBFixedString(5)>
        Dim SIABenP5() As Char '5

    End Structure


    ''' <summary>
    ''' Instance joined by the "TPGEP5" case.
    ''' </summary>
    Public TPGEP5 As TPGEP5R
    Public TPGEP5A() As TPGEP5R
#End Region


#Region "TP.Record dettaglio Credito/conto ordinante pagamento "


    ''' <summary>
    ''' Payer account detail record. The "TPGEP6" case joins these fields in declaration order, then
    ''' pads positions 075-120 with blanks so the line is 120 chars.
    ''' </summary>
    <StructLayout(LayoutKind.Sequential)>
    Structure TPGEP6R


        'Posizioni da 001 a 001
        <MarshalAs(UnmanagedType.ByValArray, sizeconst:=1), VBFixedString(1)>
        Dim Fill1P6() As Char '1

        'Posizioni da 002 a 003
        <MarshalAs(UnmanagedType.ByValArray, sizeconst:=2), VBFixedString(2)>
        Dim TipoRP6() As Char '2

        'Posizioni da 004 a 010
        <MarshalAs(UnmanagedType.ByValArray, sizeconst:=7), VBFixedString(7)>
        Dim NrProgrP6() As Char '7

        'Posizioni da 011 a 013
        '   SG18 - posizioni 11-20
        '       INP - informazioni pagamento - 1-3
        '       INP/3301 - 11-13
        <MarshalAs(UnmanagedType.ByValArray, sizeconst:=3), VBFixedString(3)>
        Dim INP_3301P6() As Char '3

        'Posizioni da 014 a 016
        '       INP / 4403 - 14-16
        <MarshalAs(UnmanagedType.ByValArray, sizeconst:=3), VBFixedString(3)>
        Dim INP_4403P6() As Char '3

        'Posizioni da 017 a 019
        '   INP / 4401 - 17-19
        <MarshalAs(UnmanagedType.ByValArray, sizeconst:=3), VBFixedString(3)>
        Dim INP_4401P6() As Char '3

        '       CTA - informazioni conto
        'Posizioni da 020 a 022
        '   CTA / 3139 - 20-22
        <MarshalAs(UnmanagedType.ByValArray, sizeconst:=3), VBFixedString(3)>
        Dim CTA_3139P6() As Char '3


        'Posizioni da 023 a 039
        '   CTA / 3413 - 23-39 - codice IBAN o CC
        <MarshalAs(UnmanagedType.ByValArray, sizeconst:=17), VBFixedString(17)>
        Dim CTA_3413P6() As Char '17

        'Posizioni da 040 a 074
        '   CTA / 3412 - 40-74 - codice IBAN o CC
        <MarshalAs(UnmanagedType.ByValArray, sizeconst:=35), VBFixedString(35)>
        Dim CTA_3412P6() As Char '35

    End Structure

    ''' <summary>
    ''' Instance joined by the "TPGEP6" case. Its arrays total 1+2+7+3+3+3+3+17+35 = 74 characters,
    ''' so the case appends 46 spaces to reach 120.
    ''' </summary>
    Public TPGEP6 As TPGEP6R
    Public TPGEP6A() As TPGEP6R
#End Region


#Region "TP.Record motivo di pagamento"


    ''' <summary>
    ''' Payment reason record: a qualifier at 11-13, three 35-character text lines at 14-48, 49-83
    ''' and 84-118, and a filler at 119-120. A reason longer than 105 characters must be split and
    ''' trimmed by the caller across Text1P7 to Text3P7.
    ''' </summary>
    <StructLayout(LayoutKind.Sequential)>
    Structure TPGEP7R


        'Posizioni da 001 a 001
        <MarshalAs(UnmanagedType.ByValArray, sizeconst:=1), VBFixedString(1)>
        Dim Fill1P7() As Char '1

        'Posizioni da 002 a 003
        <MarshalAs(UnmanagedType.ByValArray, sizeconst:=2), VBFixedString(2)>
        Dim TipoRP7() As Char '2

        'Posizioni da 004 a 010
        <MarshalAs(UnmanagedType.ByValArray, sizeconst:=7), VBFixedString(7)>
        Dim NrProgrP7() As Char '7

        'Posizioni da 011 a 013
        '   SG18 - posizioni 11-103
        '       FTX - Testo informativo al beneficiario - 1-3
        '   FTX / 4451 - 11-13
        <MarshalAs(UnmanagedType.ByValArray, sizeconst:=3), VBFixedString(3)>
        Dim FTX_4451P7() As Char '3

        'Posizioni da 014 a 048
        <MarshalAs(UnmanagedType.ByValArray, sizeconst:=35), VBFixedString(35)>
        Dim Text1P7() As Char '35


        'Posizioni da 049 a 083
        <MarshalAs(UnmanagedType.ByValArray, sizeconst:=35), VBFixedString(35)>
        Dim Text2P7() As Char '35

        'Posizioni da 084 a 118
        <MarshalAs(UnmanagedType.ByValArray, sizeconst:=35), VBFixedString(35)>
        Dim Text3P7() As Char '35

        'Posizioni da 119 a 120
        <MarshalAs(UnmanagedType.ByValArray, sizeconst:=2), VBFixedString(2)>
        Dim Fill2P7() As Char '2

    End Structure

    ''' <summary>
    ''' Instance joined by the "TPGEP7" case.
    ''' </summary>
    Public TPGEP7 As TPGEP7R
    Public TPGEP7A() As TPGEP7R
#End Region

#Region "TP.record documenti a richiesta para effettuato "

    ''' <summary>
    ''' Document record holding two references of the same shape: type 3, number 17, text qualifier
    ''' 3, date 8 and fixed code 3, which is 34 characters. The first block runs 11-44 and is
    ''' followed by a 16-character filler up to 60. The second runs 61-94 and is followed by 26
    ''' filler characters up to 120. Even a single document still needs the second block's arrays
    ''' filled, with blanks for instance, to keep the line at 120.
    ''' </summary>
    <StructLayout(LayoutKind.Sequential)>
    Structure TPGEP8R


        'Posizioni da 001 a 001
        <MarshalAs(UnmanagedType.ByValArray, sizeconst:=1), VBFixedString(1)>
        Dim Fill1P8() As Char '1

        'Posizioni da 002 a 003
        <MarshalAs(UnmanagedType.ByValArray, sizeconst:=2), VBFixedString(2)>
        Dim TipoRP8() As Char '2

        'Posizioni da 004 a 010
        <MarshalAs(UnmanagedType.ByValArray, sizeconst:=7), VBFixedString(7)>
        Dim NrProgrP8() As Char '7

        '   SG20 - posizioni 11-60
        '       RFF - Riferimento - 1-14
        '       RFF / 1153 - 1-3
        'Posizioni da 011 a 013
        <MarshalAs(UnmanagedType.ByValArray, sizeconst:=3), VBFixedString(3)>
        Dim TipoDoc1P8() As Char '3

        '       RFF / 1154 - 4-14
        'Posizioni da 014 a 030
        <MarshalAs(UnmanagedType.ByValArray, sizeconst:=17), VBFixedString(17)>
        Dim NumFatt1P8() As Char '17

        'Posizioni da 031 a 033
        '   FTX - testo informativo per il beneficiario - 15-17
        '   FTX / 4451 - 15-17
        <MarshalAs(UnmanagedType.ByValArray, sizeconst:=3), VBFixedString(3)>
        Dim Text2P8() As Char '3

        '   DTM - data/ora/periodi 18-34
        '   DTM / 2145 - 18-20
        'Posizioni da 034 a 041
        <MarshalAs(UnmanagedType.ByValArray, sizeconst:=8), VBFixedString(8)>
        Dim DataDoc1P8() As Char '8

        '   DTM / 2379 - 21-23
        'Posizioni da 042 a 044
        <MarshalAs(UnmanagedType.ByValArray, sizeconst:=3), VBFixedString(3)>
        Dim Fixed1P8() As Char '3

        'Posizioni da 045 a 060
        <MarshalAs(UnmanagedType.ByValArray, sizeconst:=16), VBFixedString(16)>
        Dim Fill2P8() As Char '16

        'SG20 - Posizioni da 061 a 110
        '       RFF - Riferimento - 1-13
        'Posizioni da 061 a 063
        <MarshalAs(UnmanagedType.ByValArray, sizeconst:=3), VBFixedString(3)>
        Dim TipoDoc2P8() As Char '3

        '       RFF / 1154 - 4-18
        'Posizioni da 064 a 080
        <MarshalAs(UnmanagedType.ByValArray, sizeconst:=17), VBFixedString(17)>
        Dim NumFatt2P8() As Char '17

        '   FTX - testo informativo per il beneficiario 31-33
        '   FTX / 4441 31-33
        'Posizioni da 081 a 083
        <MarshalAs(UnmanagedType.ByValArray, sizeconst:=3), VBFixedString(3)>
        Dim Text3P8() As Char '3

        '   DTM - data/ora/periodo 34-46
        '   DTM / 3141 34-35
        'Posizioni da 084 a 091
        <MarshalAs(UnmanagedType.ByValArray, sizeconst:=8), VBFixedString(8)>
        Dim DataDoc2P8() As Char '8

        '   DTM / 2379 36-38
        'Posizioni da 092 a 094
        <MarshalAs(UnmanagedType.ByValArray, sizeconst:=3), VBFixedString(3)>
        Dim Fixed2P8() As Char '3

        'Posizioni da 095 a 120
        <MarshalAs(UnmanagedType.ByValArray, sizeconst:=26), VBFixedString(26)>
        Dim Fill3P8() As Char '26

    End Structure


    ''' <summary>
    ''' Instance joined by the "TPGEP8" case.
    ''' </summary>
    Public TPGEP8 As TPGEP8R
    Public TPGEP8A() As TPGEP8R
#End Region

#Region "TP.record dogana e valuta di scarico "


    ''' <summary>
    ''' Customs and currency discharge record, with widths totalling 120. The derived positions are
    ''' DataDoc1P9 20-27, DataDoganaP9 28-35, TariffaDogP9 36-42, NumCVSP9 43-54, BancaCVSP9 55-59,
    ''' CausValutaP9 60-64, ImpScaricoValP9 65-82, IndDecP9 83, TipoResaP9 84, SpeseCifP9 85-102,
    ''' PaeseBenP9 103-105 and the filler 106-120.
    ''' </summary>
    <StructLayout(LayoutKind.Sequential)>
    Structure TPGEP9R


        'Posizioni da 001 a 001
        <MarshalAs(UnmanagedType.ByValArray, sizeconst:=1), VBFixedString(1)>
        Dim Fill1P9() As Char '1

        'Posizioni da 002 a 003
        <MarshalAs(UnmanagedType.ByValArray, sizeconst:=2), VBFixedString(2)>
        Dim TipoRP9() As Char '2

        'Posizioni da 004 a 010
        <MarshalAs(UnmanagedType.ByValArray, sizeconst:=7), VBFixedString(7)>
        Dim NrProgrP9() As Char '7

        'Posizioni da 011 a 013
        '   DTM - data/ora/periodi 11-13
        <MarshalAs(UnmanagedType.ByValArray, sizeconst:=3), VBFixedString(3)>
        Dim Fixed1P9() As Char '3

        'Posizioni da 014 a 016
        '   DTM / 2379 - 11-13
        <MarshalAs(UnmanagedType.ByValArray, sizeconst:=3), VBFixedString(3)>
        Dim Fixed2P9() As Char '3

        'Posizioni da 017 a 019
        '   FTX - Testo informativo per il beneficiario 14-16
        '   FTX / 4451 - 14-16
        <MarshalAs(UnmanagedType.ByValArray, sizeconst:=3), VBFixedString(3)>
        Dim FTX_4451P9() As Char '3

        'SG20-2 - Posiozioni da 020 a 101
        '   RFF - riferimento - 1-34
        '   RFF / 1153 - 1-3
        '   RFF / 1154 - 4-30
        'Posizioni da 020 a 027
        '   RFF / 3139 - 31-34
        <MarshalAs(UnmanagedType.ByValArray, sizeconst:=8), VBFixedString(8)>
        Dim DataDoc1P9() As Char '8

        'Posizioni da 028 a 035
        '   DTM - data/ora/periodo - 1-12
        '   DTM / 2379 - 1-3
        <MarshalAs(UnmanagedType.ByValArray, sizeconst:=8), VBFixedString(8)>
        Dim DataDoganaP9() As Char '8

        'Posizioni da 036 a 042
        '   DTM / 2380 - 4-11
        <MarshalAs(UnmanagedType.ByValArray, sizeconst:=7), VBFixedString(7)>
        Dim TariffaDogP9() As Char '7

        'Posizoni da 043 a 054
        '   CUX - Qualificatore monetario - 29-56
        '   CUX / 6345 - 29-31
        <MarshalAs(UnmanagedType.ByValArray, sizeconst:=12), VBFixedString(12)>
        Dim NumCVSP9() As Char '12

        'Posizioni da 055 a 059
        '   CUX / 6341 - 32-34
        <MarshalAs(UnmanagedType.ByValArray, sizeconst:=5), VBFixedString(5)>
        Dim BancaCVSP9() As Char '5

        'Posizioni da 060 a 064
        '   DTM / 2380 - 5-12
        <MarshalAs(UnmanagedType.ByValArray, sizeconst:=5), VBFixedString(5)>
        Dim CausValutaP9() As Char '5

        'Posizioni da 065 a 082
        '   MOA - Importo Pagamento 1-28
        '       MOA - Qualificatore dell'importo - 1-4
        '       MOA - Qualific importo - 5-7
        '       InellO blocco M ...
        '           MOA - Codice importo scarico
        <MarshalAs(UnmanagedType.ByValArray, sizeconst:=18), VBFixedString(18)>
        Dim ImpScaricoValP9() As Char '18

        'Posizioni da 083 a 083
        <MarshalAs(UnmanagedType.ByValArray, sizeconst:=1), VBFixedString(1)>
        Dim IndDecP9() As Char '1

        'Posizioni da 084 a 084
        <MarshalAs(UnmanagedType.ByValArray, sizeconst:=1), VBFixedString(1)>
        Dim TipoResaP9() As Char '1

        'Posizioni da 085 a 102
        <MarshalAs(UnmanagedType.ByValArray, sizeconst:=18), VBFixedString(18)>
        Dim SpeseCifP9() As Char '18

        'Posizioni da 103 a 105
        <MarshalAs(UnmanagedType.ByValArray, sizeconst:=3), VBFixedString(3)>
        Dim PaeseBenP9() As Char '3

        'Posizioni da 106 a 120
        <MarshalAs(UnmanagedType.ByValArray, sizeconst:=15), VBFixedString(15)>
        Dim Fill2P9() As Char '15

    End Structure

    ''' <summary>
    ''' Instance joined by the "TPGEP9" case.
    ''' </summary>
    Public TPGEP9 As TPGEP9R
    Public TPGEP9A() As TPGEP9R
#End Region


#Region "TP.Record identificativo fine mittente"


    ''' <summary>
    ''' Sender end record. Its widths 1, 2, 5, 5, 6, 20, 6, 7, 12, 18, 7, 25 and 6 total 120,
    ''' placing NrDisposizioni at 46-52, ImportoTotaleEF at 65-82 and NrRecord at 83-89.
    ''' </summary>
    <StructLayout(LayoutKind.Sequential)>
    Structure TPGEEFR

        'Posizioni da 001 a 001
        <MarshalAs(UnmanagedType.ByValArray, sizeconst:=1), VBFixedString(1)>
        Dim Fill1EF() As Char '1

        'Posizioni da 002 a 003
        <MarshalAs(UnmanagedType.ByValArray, sizeconst:=2), VBFixedString(2)>
        Dim TipoREF() As Char '2

        'Posizioni da 004 a 008
        <MarshalAs(UnmanagedType.ByValArray, sizeconst:=5), VBFixedString(5)>
        Dim Mittente() As Char '5

        'Posizioni da 009 a 013
        <MarshalAs(UnmanagedType.ByValArray, sizeconst:=5), VBFixedString(5)>
        Dim Ricevente() As Char '5

        'Posizioni da 014 a 019
        <MarshalAs(UnmanagedType.ByValArray, sizeconst:=6), VBFixedString(6)>
        Dim DataDoc() As Char '6

        'Posizioni da 020 a 039
        <MarshalAs(UnmanagedType.ByValArray, sizeconst:=20), VBFixedString(20)>
        Dim NomeDoc() As Char '20

        'Posizioni da 040 a 045
        <MarshalAs(UnmanagedType.ByValArray, sizeconst:=6), VBFixedString(6)>
        Dim RifEFRH() As Char '6 

        'Posizioni da 046 a 052
        <MarshalAs(UnmanagedType.ByValArray, sizeconst:=7), VBFixedString(7)>
        Dim NrDisposizioni() As Char '7

        'Posizioni da 053 a 064
        <MarshalAs(UnmanagedType.ByValArray, sizeconst:=12), VBFixedString(12)>
        Dim Fill2EF() As Char '12

        'Posizioni da 065 a 082
        <MarshalAs(UnmanagedType.ByValArray, sizeconst:=18), VBFixedString(18)>
        Dim ImportoTotaleEF() As Char '18

        'Posizioni da 083 a 089
        <MarshalAs(UnmanagedType.ByValArray, sizeconst:=7), VBFixedString(7)>
        Dim NrRecord() As Char '7

        'Posizioni da 090 a 114
        <MarshalAs(UnmanagedType.ByValArray, sizeconst:=25), VBFixedString(25)>
        Dim Fill3EF() As Char '25

        'Posizioni da 115 a 120
        <MarshalAs(UnmanagedType.ByValArray, sizeconst:=6), VBFixedString(6)>
        Dim NonDispEF() As Char '6


    End Structure
    ''' <summary>
    ''' Instance for the sender end record, read by the last case of AggiungiPagamentoEstero.
    ''' </summary>
    Public TPGEEF As TPGEEFR
    Public TPGEEFA() As TPGEEFR


    ''' <summary>
    ''' Excel row counter shared by AggiungiPagamentoEstero, which sets it to 0, and
    ''' InserisciRigaPag, which increments it before use, so the first row written after a reset is
    ''' row 1.
    ''' </summary>
    Private K As Integer

#End Region

    ''' <summary>
    ''' The StreamWriter constructor creates the file at Percorso, or empties an existing one, and
    ''' the writer is kept in ApriDbSede.objStreamWriter for other modules. Percorso is passed ByRef
    ''' but not changed. The writer is not closed here, so buffered text reaches the file only when
    ''' whoever owns it flushes or disposes it.
    ''' </summary>
    Public Sub CreaPagamentoEstero(ByRef Percorso As String)

        'Apre il file di Testo
        ApriDbSede.objStreamWriter = New StreamWriter(Percorso)

    End Sub

    Public Sub ModificaPagamentoEstero(ByRef Percorso As String)


    End Sub

    ''' <summary>
    ''' Builds one 120-character line from the record instance named by Quale and passes it to
    ''' GestioneTxt.AggiungiTesto. The caller must fill that instance first. The line is built fresh
    ''' from the instance's current arrays on every call, so calling twice writes the same record
    ''' twice. Quale is passed ByRef but not changed.
    ''' </summary>
    Public Sub AggiungiPagamentoEstero(ByRef Quale As String)

        ' Holds the length of the finished line. Len returns 0 when Riga is Nothing, which also
        ' triggers the short-line message.
        Dim lun As Double

        'Init Riga Variabile di scrittura

        K = 0
        ' Quale is matched against fixed record names. A name that matches no case writes nothing
        ' and leaves ScritturaRiba.Riga as it was, so the length check below then reports on the
        ' previous line.
        Select Case Quale
            ' Sender identification line. Its 13 arrays are joined in declaration order, and that
            ' order alone fixes their positions.
            Case "TPGEPEG"
                With TPGEPEG

                    ' Each case starts with a plain assignment rather than +=, which discards the
                    ' previous record's text held in the shared ScritturaRiba.Riga.
                    ScritturaRiba.Riga = New String(.Fill1PE)
                    ScritturaRiba.Riga += New String(.TipoRPE)
                    ScritturaRiba.Riga += New String(.SIAMittentePE)
                    ScritturaRiba.Riga += New String(.ABIOrdPE)
                    ScritturaRiba.Riga += New String(.DataDoc)
                    ScritturaRiba.Riga += New String(.NomeDoc)
                    ScritturaRiba.Riga += New String(.RifPEPE)
                    ' Filler arrays are joined like any other field, so they must be filled too,
                    ' for example with 59 spaces. If Fill2PE is left unassigned it adds nothing
                    ' and the line comes out at 61 characters.
                    ScritturaRiba.Riga += New String(.Fill2PE)
                    ScritturaRiba.Riga += New String(.TipoFlusso)
                    ScritturaRiba.Riga += New String(.Qualificatore)
                    ScritturaRiba.Riga += New String(.BancaVeicolatore)
                    ScritturaRiba.Riga += New String(.Fill3PE)
                    ScritturaRiba.Riga += New String(.Fill4PE)

                    ' The line is handed on once per call, before the length check, so a line of
                    ' the wrong length has already been passed along by the time the message
                    ' appears.
                    GestioneTxt.AggiungiTesto(ScritturaRiba.Riga)

                End With

            ' Message header line: 24 arrays joined in declaration order for 120 characters.
            Case "TPGEH1"
                With TPGEH1

                    Dim I As Integer = 1
                    ScritturaRiba.Riga = ""
                    ScritturaRiba.Riga = New String(.Fill1H1)
                    ScritturaRiba.Riga += New String(.TipoRH1)
                    ScritturaRiba.Riga += New String(.NrProgrH1)

                    ScritturaRiba.Riga += New String(.UNH_0065H1)
                    ScritturaRiba.Riga += New String(.UNH_0052)
                    ScritturaRiba.Riga += New String(.UNH_0054)
                    ScritturaRiba.Riga += New String(.UNH_0051)
                    ScritturaRiba.Riga += New String(.Flag1H1)
                    ' UniqnrPaymH1 contributes 34 characters. A shorter payment reference must be
                    ' blank-padded to 34, or every later date and code moves left.
                    ScritturaRiba.Riga += New String(.UniqnrPaymH1)
                    ScritturaRiba.Riga += New String(.Fill2H1)

                    ScritturaRiba.Riga += New String(.Flag2H1)
                    ScritturaRiba.Riga += New String(.DTM_2379H1)
                    ScritturaRiba.Riga += New String(.DataEmPagH1)
                    ScritturaRiba.Riga += New String(.FormData1H1)

                    ScritturaRiba.Riga += New String(.Flag3H1)
                    ScritturaRiba.Riga += New String(.DataEsecuzH1)
                    ScritturaRiba.Riga += New String(.FormData2H1)
                    ScritturaRiba.Riga += New String(.Flag4H1)
                    ScritturaRiba.Riga += New String(.DataValBenH1)
                    ScritturaRiba.Riga += New String(.FormData3H1)

                    ScritturaRiba.Riga += New String(.TipoTransH1)
                    ScritturaRiba.Riga += New String(.CeanPaymH1)
                    ScritturaRiba.Riga += New String(.Fill3H1)
                    ScritturaRiba.Riga += New String(.CheckKeyH1)


                    GestioneTxt.AggiungiTesto(ScritturaRiba.Riga)

                End With

            ' Charges line: the common prefix, then the payment form, the charge codes and the
            ' correspondent account, then the 75-character filler.
            Case "TPGEP0"
                With TPGEP0

                    ScritturaRiba.Riga = New String(.Fill1P0)
                    ScritturaRiba.Riga += New String(.TipoRP0)
                    ScritturaRiba.Riga += New String(.NrProgrP0)

                    ScritturaRiba.Riga += New String(.FormaPagP0)
                    ScritturaRiba.Riga += New String(.OneriToP0)

                    ScritturaRiba.Riga += New String(.CABAddOneriP0)
                    ScritturaRiba.Riga += New String(.FCA_1131P0)
                    ScritturaRiba.Riga += New String(.FCA_3055P0)

                    ScritturaRiba.Riga += New String(.CCorrOneriP0)
                    ScritturaRiba.Riga += New String(.CInOneriP0)
                    ScritturaRiba.Riga += New String(.Fill2P0)

                    GestioneTxt.AggiungiTesto(ScritturaRiba.Riga)

                End With

            ' Payment currency line. The amount and both exchange rates are copied as characters,
            ' with no numeric formatting applied here.
            Case "TPGEP1"
                With TPGEP1

                    ScritturaRiba.Riga = New String(.Fill1P1)
                    ScritturaRiba.Riga += New String(.TipoRP1)
                    ScritturaRiba.Riga += New String(.NrProgrP1)

                    ScritturaRiba.Riga += New String(.MOA_5025P1)
                    ScritturaRiba.Riga += New String(.ImpPagP1)

                    ScritturaRiba.Riga += New String(.CurrPagP1)
                    ScritturaRiba.Riga += New String(.CUX_67P1)
                    ScritturaRiba.Riga += New String(.CurrCCDebitoP1)
                    ScritturaRiba.Riga += New String(.ExchRateP1)

                    ScritturaRiba.Riga += New String(.CUX_68P1)
                    ScritturaRiba.Riga += New String(.CurrCCCreditoP1)
                    ScritturaRiba.Riga += New String(.ExchRateFixP1)
                    ScritturaRiba.Riga += New String(.Fill2P1)

                    ' After the 11-character filler, RFF_1153P1 and RFF_1154 fill positions
                    ' 82-119, leaving Fill3P1 as the final column at 120.
                    ScritturaRiba.Riga += New String(.RFF_1153P1)
                    ScritturaRiba.Riga += New String(.RFF_1154)
                    ScritturaRiba.Riga += New String(.Fill3P1)

                    GestioneTxt.AggiungiTesto(ScritturaRiba.Riga)

                End With


            ' Bank coordinates line: payer IBAN and BIC, a 5-character filler, then beneficiary
            ' IBAN and BIC.
            Case "TPGEPH"
                With TPGEPH

                    ScritturaRiba.Riga = New String(.Fill1PH)
                    ScritturaRiba.Riga += New String(.TipoRPH)
                    ScritturaRiba.Riga += New String(.NrProgrPH)

                    ' Both IBAN arrays are 34 characters wide whatever the account's real length,
                    ' so any padding must already be inside the array.
                    ScritturaRiba.Riga += New String(.IBANOrdinantePH)
                    ScritturaRiba.Riga += New String(.BICOrdinantePH)
                    ScritturaRiba.Riga += New String(.Fill2PH)


                    ScritturaRiba.Riga += New String(.IBANBenefPH)
                    ScritturaRiba.Riga += New String(.BICBenefPh)
                    ScritturaRiba.Riga += New String(.Fill3Ph)


                    GestioneTxt.AggiungiTesto(ScritturaRiba.Riga)

                End With


            ' Beneficiary bank line: qualifier, name, town and filler.
            Case "TPGEP3"
                With TPGEP3

                    ScritturaRiba.Riga = New String(.Fill1P3)
                    ScritturaRiba.Riga += New String(.TipoRP3)
                    ScritturaRiba.Riga += New String(.NrProgrP3)

                    ScritturaRiba.Riga += New String(.FII_3035P3)

                    ScritturaRiba.Riga += New String(.NomeBanP3)
                    ScritturaRiba.Riga += New String(.SedeBancaP3)

                    ScritturaRiba.Riga += New String(.Fill2P3)


                    GestioneTxt.AggiungiTesto(ScritturaRiba.Riga)

                End With

            ' Payer address line.
            Case "TPGEP4"
                With TPGEP4
                    ScritturaRiba.Riga = New String(.Fill1P4)
                    ScritturaRiba.Riga += New String(.TipoRP4)
                    ScritturaRiba.Riga += New String(.NrProgrP4)

                    ScritturaRiba.Riga += New String(.ViaBenP4)

                    ScritturaRiba.Riga += New String(.NomeSocP4)

                    ScritturaRiba.Riga += New String(.IndirOrdP4)
                    ScritturaRiba.Riga += New String(.PiazzaOrdP4)
                    ScritturaRiba.Riga += New String(.SIAOrdP4)

                    GestioneTxt.AggiungiTesto(ScritturaRiba.Riga)

                End With


            ' Beneficiary address line, with the same column layout as the payer address line.
            Case "TPGEP5"
                With TPGEP5
                    ScritturaRiba.Riga = New String(.Fill1P5)
                    ScritturaRiba.Riga += New String(.TipoRP5)
                    ScritturaRiba.Riga += New String(.NrProgrP5)

                    ScritturaRiba.Riga += New String(.ViaBenP5)

                    ScritturaRiba.Riga += New String(.NomeSocBenP5)

                    ScritturaRiba.Riga += New String(.IndirBenP5)
                    ScritturaRiba.Riga += New String(.PiazzaBenP5)
                    ScritturaRiba.Riga += New String(.SIABenP5)

                    GestioneTxt.AggiungiTesto(ScritturaRiba.Riga)

                End With


            ' Payer account line. The TPGEP6R fields fill positions 1-74; the rest is padded with
            ' blanks to 120.
            Case "TPGEP6"
                With TPGEP6

                    ScritturaRiba.Riga = New String(.Fill1P6)
                    ScritturaRiba.Riga += New String(.TipoRP6)
                    ScritturaRiba.Riga += New String(.NrProgrP6)

                    ScritturaRiba.Riga += New String(.INP_3301P6)
                    ScritturaRiba.Riga += New String(.INP_4403P6)
                    ScritturaRiba.Riga += New String(.INP_4401P6)
                    ScritturaRiba.Riga += New String(.CTA_3139P6)
                    ScritturaRiba.Riga += New String(.CTA_3413P6)
                    ScritturaRiba.Riga += New String(.CTA_3412P6)
                    ' PadRight only adds spaces: from 74 characters it appends 46. It never
                    ' shortens, so fields that together exceed 120 pass through unchanged and are
                    ' caught by the length check.
                    ScritturaRiba.Riga = ScritturaRiba.Riga.PadRight(120)


                    GestioneTxt.AggiungiTesto(ScritturaRiba.Riga)

                End With


            ' Payment reason line: the qualifier, three 35-character text lines and a 2-character
            ' filler.
            Case "TPGEP7"
                With TPGEP7
                    ScritturaRiba.Riga = New String(.Fill1P7)
                    ScritturaRiba.Riga += New String(.TipoRP7)
                    ScritturaRiba.Riga += New String(.NrProgrP7)

                    ScritturaRiba.Riga += New String(.FTX_4451P7)
                    ScritturaRiba.Riga += New String(.Text1P7)
                    ScritturaRiba.Riga += New String(.Text2P7)
                    ScritturaRiba.Riga += New String(.Text3P7)
                    ScritturaRiba.Riga += New String(.Fill2P7)

                    GestioneTxt.AggiungiTesto(ScritturaRiba.Riga)

                End With


            ' Document line: two reference blocks, each followed by its filler, joined in
            ' declaration order.
            Case "TPGEP8"
                With TPGEP8
                    ScritturaRiba.Riga = New String(.Fill1P8)
                    ScritturaRiba.Riga += New String(.TipoRP8)
                    ScritturaRiba.Riga += New String(.NrProgrP8)
                    ScritturaRiba.Riga += New String(.TipoDoc1P8)


                    ScritturaRiba.Riga += New String(.NumFatt1P8)

                    ScritturaRiba.Riga += New String(.Text2P8)

                    ' DataDoc1P8 is 8 characters, so the date must already be formatted to that
                    ' width.
                    ScritturaRiba.Riga += New String(.DataDoc1P8)
                    ScritturaRiba.Riga += New String(.Fixed1P8)

                    ScritturaRiba.Riga += New String(.Fill2P8)

                    ScritturaRiba.Riga += New String(.TipoDoc2P8)
                    ScritturaRiba.Riga += New String(.NumFatt2P8)
                    ScritturaRiba.Riga += New String(.Text3P8)

                    ScritturaRiba.Riga += New String(.DataDoc2P8)
                    ScritturaRiba.Riga += New String(.Fixed2P8)

                    ScritturaRiba.Riga += New String(.Fill3P8)


                    GestioneTxt.AggiungiTesto(ScritturaRiba.Riga)

                End With

            ' Customs and currency discharge line.
            Case "TPGEP9"
                With TPGEP9
                    ScritturaRiba.Riga = New String(.Fill1P9)
                    ScritturaRiba.Riga += New String(.TipoRP9)
                    ScritturaRiba.Riga += New String(.NrProgrP9)

                    ScritturaRiba.Riga += New String(.Fixed1P9)
                    ScritturaRiba.Riga += New String(.Fixed2P9)
                    ScritturaRiba.Riga += New String(.FTX_4451P9)

                    ScritturaRiba.Riga += New String(.DataDoc1P9)

                    ScritturaRiba.Riga += New String(.DataDoganaP9)
                    ScritturaRiba.Riga += New String(.TariffaDogP9)
                    ScritturaRiba.Riga += New String(.NumCVSP9)
                    ScritturaRiba.Riga += New String(.BancaCVSP9)
                    ScritturaRiba.Riga += New String(.CausValutaP9)
                    ' ImpScaricoValP9 and SpeseCifP9 are 18 characters each, with the single
                    ' characters IndDecP9 and TipoResaP9 between them.
                    ScritturaRiba.Riga += New String(.ImpScaricoValP9)
                    ScritturaRiba.Riga += New String(.IndDecP9)
                    ScritturaRiba.Riga += New String(.TipoResaP9)
                    ScritturaRiba.Riga += New String(.SpeseCifP9)
                    ScritturaRiba.Riga += New String(.PaeseBenP9)
                    ScritturaRiba.Riga += New String(.Fill2P9)

                    GestioneTxt.AggiungiTesto(ScritturaRiba.Riga)

                End With

            ' End record line. The case label is "TPGEFR" while the instance is TPGEEF, so callers
            ' must pass "TPGEFR" to reach this case.
            Case "TPGEFR"
                With TPGEEF

                    ScritturaRiba.Riga = New String(.Fill1EF)
                    ScritturaRiba.Riga += New String(.TipoREF)
                    ScritturaRiba.Riga += New String(.Mittente)
                    ScritturaRiba.Riga += New String(.Ricevente)
                    ScritturaRiba.Riga += New String(.DataDoc)
                    ScritturaRiba.Riga += New String(.NomeDoc)
                    ScritturaRiba.Riga += New String(.RifEFRH)
                    ScritturaRiba.Riga += New String(.NrDisposizioni)
                    ScritturaRiba.Riga += New String(.Fill2EF)
                    ' ImportoTotaleEF and NrRecord are copied as given, since nothing in this
                    ' module counts the lines written or sums the amounts. The caller must supply
                    ' these totals already formatted to their widths.
                    ScritturaRiba.Riga += New String(.ImportoTotaleEF)
                    ScritturaRiba.Riga += New String(.NrRecord)
                    ScritturaRiba.Riga += New String(.Fill3EF)
                    ScritturaRiba.Riga += New String(.NonDispEF)

                    GestioneTxt.AggiungiTesto(ScritturaRiba.Riga)

                End With


        End Select
        ' Runs for every Quale after the Select. For example, a TPGEP1 call where ImpPagP1 was
        ' given 15 characters instead of 18 yields 117, and the message shows 117.
        lun = Len(ScritturaRiba.Riga)
        ' A short line comes from an array shorter than its stated width, with an unassigned array
        ' counting as zero.
        If lun < 120 Then
            ' Only the number is shown, not Quale. The box is modal, so processing pauses until it
            ' is dismissed.
            MsgBox(lun)
        End If
        ' A long line comes from an array assigned more characters than its stated width, and
        ' nothing here truncates it.
        If lun > 120 Then
            MsgBox(lun)
        End If

    End Sub

    ''' <summary>
    ''' Writes Cosa into column 1 and Riga into column 2 of the next row of the Excel application
    ''' held by GestisciExcel.MyXl, using the shared counter K for the row.
    ''' </summary>
    Private Sub InserisciRigaPag(ByVal Cosa As String, ByVal Riga As String)

        ' K is incremented before use, so after it is reset to 0 the first call writes row 1 and
        ' each following call the next row down.
        K += 1

        ' Cells on the Application object refers to the active sheet, so whichever sheet is active
        ' when this runs receives the rows.
        GestisciExcel.MyXl.Application.Cells(K, 1).Select()

        GestisciExcel.MyXl.Application.Cells(K, 1).Value = Cosa

        ' Riga goes beside its label in column 2 of the same row.
        GestisciExcel.MyXl.Application.Cells(K, 2).Value = Riga

    End Sub

End Module
