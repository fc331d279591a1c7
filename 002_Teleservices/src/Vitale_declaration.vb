' Global declarations shared by the teleservices code: fixed-width record structures for
' card-reader and prestation data, module-level flags and counters, constant strings used when
' building messages, DAO recordsets, and one routine. The globals have no locking or setup order
' of their own, so any caller reads whatever another part of the program last stored. The single
' routine, conversionmutuelle131140, appends a new complementary-insurance entry to
' VITALE.cbenef(indm). It fills that entry from fields of VITALE.benef(indm) and then reads a
' count placed after the variable-length rights periods.
Option Strict Off
Option Explicit On
Imports VB = Microsoft.VisualBasic
Public Module Vitale_declaration
	
	' Type de droit de facturation d'un professionnel de santé
	Public Structure droitsprofsante
		Dim specialite As Short ' code dspé
		Dim prestations() As String ' liste des prestations du PS
	End Structure
	
	''' <summary>
	''' Each Char array here gets a fixed length from VBFixedString and MarshalAs ByValArray
	''' SizeConst, so the record keeps a fixed width for unmanaged calls or VB file I/O. The arrays
	''' themselves are still Nothing until assigned.
	''' </summary>
	Public Structure leccartevitale
		<VBFixedString(8), System.Runtime.InteropServices.MarshalAs(System.Runtime.InteropServices.UnmanagedType.ByValArray, SizeConst:=8)> Public nomres() As Char
		<VBFixedString(8), System.Runtime.InteropServices.MarshalAs(System.Runtime.InteropServices.UnmanagedType.ByValArray, SizeConst:=8)> Public Date_Renamed() As Char
		<VBFixedString(8), System.Runtime.InteropServices.MarshalAs(System.Runtime.InteropServices.UnmanagedType.ByValArray, SizeConst:=8)> Public datpres() As Char
	End Structure

	Public Structure leccps
		<VBFixedString(8), System.Runtime.InteropServices.MarshalAs(System.Runtime.InteropServices.UnmanagedType.ByValArray, SizeConst:=8)> Public nomres() As Char
		<VBFixedString(10), System.Runtime.InteropServices.MarshalAs(System.Runtime.InteropServices.UnmanagedType.ByValArray, SizeConst:=10)> Public codport() As Char
	End Structure
	
	''' <summary>
	''' Single shared instance, visible to every caller of the module.
	''' </summary>
	Public leccps1 As leccps

	Public Structure presta
		<VBFixedString(4), System.Runtime.InteropServices.MarshalAs(System.Runtime.InteropServices.UnmanagedType.ByValArray, SizeConst:=4)> Public Code() As Char
		Dim montantt As Single
		Dim Quantite As Single
		Dim coef As Single
	End Structure
	
	Public Structure saisieprestation
		<VBFixedString(10), System.Runtime.InteropServices.MarshalAs(System.Runtime.InteropServices.UnmanagedType.ByValArray, SizeConst:=10)> Public datpres() As Char
		<VBFixedString(30), System.Runtime.InteropServices.MarshalAs(System.Runtime.InteropServices.UnmanagedType.ByValArray, SizeConst:=30)> Public libprest() As Char
	End Structure
	
	''' <summary>
	''' VBFixedArray(10) and ReDim presta1(10) both give bounds 0 to 10, so there are eleven presta
	''' entries. Initialize must run on each instance before presta1 is indexed, because a
	''' structure's array field starts as Nothing.
	''' </summary>
	Public Structure prestationu
		<VBFixedArray(10)> Public presta1() As presta
		Public Sub Initialize()
			ReDim presta1(10)
		End Sub
	End Structure
	
	''' <summary>
	''' The declared widths add up to 92 characters (2+2+1+14+1+40+1+8+1+1+8+1+1+2+2+2+1+1+1+1+1).
	''' Reordering or resizing a field shifts every later field in the fixed layout.
	''' </summary>
	Public Structure situation_cps
		<VBFixedString(2), System.Runtime.InteropServices.MarshalAs(System.Runtime.InteropServices.UnmanagedType.ByValArray, SizeConst:=2)> Public modeex() As Char
		<VBFixedString(2), System.Runtime.InteropServices.MarshalAs(System.Runtime.InteropServices.UnmanagedType.ByValArray, SizeConst:=2)> Public secteur() As Char
		<VBFixedString(1), System.Runtime.InteropServices.MarshalAs(System.Runtime.InteropServices.UnmanagedType.ByValArray, SizeConst:=1)> Public typidstruc() As Char
		<VBFixedString(14), System.Runtime.InteropServices.MarshalAs(System.Runtime.InteropServices.UnmanagedType.ByValArray, SizeConst:=14)> Public noidstruc() As Char
		<VBFixedString(1), System.Runtime.InteropServices.MarshalAs(System.Runtime.InteropServices.UnmanagedType.ByValArray, SizeConst:=1)> Public cleidstruc() As Char
		<VBFixedString(40), System.Runtime.InteropServices.MarshalAs(System.Runtime.InteropServices.UnmanagedType.ByValArray, SizeConst:=40)> Public raisonsoc() As Char
		<VBFixedString(1), System.Runtime.InteropServices.MarshalAs(System.Runtime.InteropServices.UnmanagedType.ByValArray, SizeConst:=1)> Public typidps() As Char
		<VBFixedString(8), System.Runtime.InteropServices.MarshalAs(System.Runtime.InteropServices.UnmanagedType.ByValArray, SizeConst:=8)> Public noidps() As Char
		<VBFixedString(1), System.Runtime.InteropServices.MarshalAs(System.Runtime.InteropServices.UnmanagedType.ByValArray, SizeConst:=1)> Public cleidps() As Char
		<VBFixedString(1), System.Runtime.InteropServices.MarshalAs(System.Runtime.InteropServices.UnmanagedType.ByValArray, SizeConst:=1)> Public typidre() As Char
		<VBFixedString(8), System.Runtime.InteropServices.MarshalAs(System.Runtime.InteropServices.UnmanagedType.ByValArray, SizeConst:=8)> Public noidre() As Char
		<VBFixedString(1), System.Runtime.InteropServices.MarshalAs(System.Runtime.InteropServices.UnmanagedType.ByValArray, SizeConst:=1)> Public cleidre() As Char
		<VBFixedString(1), System.Runtime.InteropServices.MarshalAs(System.Runtime.InteropServices.UnmanagedType.ByValArray, SizeConst:=1)> Public codconv() As Char
		<VBFixedString(2), System.Runtime.InteropServices.MarshalAs(System.Runtime.InteropServices.UnmanagedType.ByValArray, SizeConst:=2)> Public codspe() As Char
		<VBFixedString(2), System.Runtime.InteropServices.MarshalAs(System.Runtime.InteropServices.UnmanagedType.ByValArray, SizeConst:=2)> Public codzt() As Char
		<VBFixedString(2), System.Runtime.InteropServices.MarshalAs(System.Runtime.InteropServices.UnmanagedType.ByValArray, SizeConst:=2)> Public codzik() As Char
		<VBFixedString(1), System.Runtime.InteropServices.MarshalAs(System.Runtime.InteropServices.UnmanagedType.ByValArray, SizeConst:=1)> Public codagr1() As Char
		<VBFixedString(1), System.Runtime.InteropServices.MarshalAs(System.Runtime.InteropServices.UnmanagedType.ByValArray, SizeConst:=1)> Public codagr2() As Char
		<VBFixedString(1), System.Runtime.InteropServices.MarshalAs(System.Runtime.InteropServices.UnmanagedType.ByValArray, SizeConst:=1)> Public codagr3() As Char
		<VBFixedString(1), System.Runtime.InteropServices.MarshalAs(System.Runtime.InteropServices.UnmanagedType.ByValArray, SizeConst:=1)> Public habfse() As Char
		<VBFixedString(1), System.Runtime.InteropServices.MarshalAs(System.Runtime.InteropServices.UnmanagedType.ByValArray, SizeConst:=1)> Public hablot() As Char
	End Structure
	
	Public assurecomp131 As Structures_publiques_services.SSVBloc
	Public cv1 As structures_publiques_cartevitale.cartevitale
	''' <summary>
	''' Both arrays have upper bound 10, so they hold eleven elements numbered 0 to 10. Each
	''' prestations element still needs Initialize before its presta1 can be used.
	''' </summary>
	Public pr(10) As saisieprestation
	Public prestations(10) As prestationu
	Public droitspresta As droitsprofsante
	Public forclost As Boolean
	Public indjust As Short
	Public frfeuro As Short
	Public enchargsoin As Short
	Public wsignerfse As Short
	Public oklirevitale As Short
	Public oklirecps As Short
	Public loginpresente As Short
	
	Public Const numeroagrement As String = "XXXXXXXXXXXX"
	Public Const versionSTR As String = "1.40.14.13"
    Public Const VerCDC As String = " - CdC 1.40.14"
	Public Const sujet_message As String = "SV140800/"
	
	Public emissionps As Short
	Public pasdelecteur As Short
	Public identpatient As Integer
	Public modifcomboprescripteur As Short
	Public modifcombobanques As Short
	
	Public lFSEvisuARL As Integer
	Public nouveauapp As Short
	
	''' <summary>
	''' Upper bound 20 gives 21 entries, 0 to 20.
	''' </summary>
	Public PatientVitale(20) As structures_publiques_cartevitale.donnpatass
	
	'description CardManager140 V2.0
	Public nbstruct140 As Short
	''' <summary>
	''' Declared without bounds, so it is Nothing until it is ReDimmed.
	''' </summary>
	Public struct140() As Structures_publiques_services.SSVBloc
	
	Public wbanque As String
	Public wspecia As String
	Public sqlstr As String
	Public libspe As String
	
	'message FISI/SV
	Public Const FISISV_SEPAR As String = "<#F>"
	' Prestataire
	Public Const FCC_EMETTEUR As String = "000000"
	Public Const FCC_VERSION As String = "01.01"
	Public Const FCC_OS As String = "07"
	Public Const FCC_QUANTITE1 As String = "00000001"
	' Logiciel de préparation de facture
	Public Const MIF_EMETTEUR As String = "000000"
	Public Const MIF_VERSION As String = "02.00"
	Public Const MIF_OS As String = "07"
	Public Const MIF_QUANTITE1 As String = "00000001"
	Public Const TABUL As String = "    "
	
	Public lecturemanuellevitale As Boolean

	Public Structure t_CPS
		Public nomPS As String
		Public prenomPS As String
		Public adeli As String
	End Structure
	
	Public snap_patient As DAO.Recordset
	Public snap_orgadest As DAO.Recordset
	Public snap_jc As DAO.Recordset
	Public noidpat As Integer
	Public snappass As DAO.Recordset
	Public dynaapp As DAO.Recordset
	Public oldnum As String
	Public oldnompre As String
	
	''' <summary>
	''' Defaults to eModeLecteur131, because that member is the enum's first, with value 0, and a
	''' module field starts at 0.
	''' </summary>
	Public ModeLecteurSV As eModeLecteur
	Public lecteurunquarante As Boolean
	
	Public Enum eModeLecteur
		eModeLecteur131
		eModeLecteur140
	End Enum
	
	
	Public eccbenvit As Boolean
	Public alsacemoselle As String
	Public identvit As String
	Public tbv As String
	Public indbvit As Short
	Public timerlongvit As Integer
	Public timercourtvit As Integer
	''' <summary>
	''' In VB.NET the As clause applies to every name in the list, so both vitpresente and lectureOK
	''' are Boolean. Likewise, all four l_ variables below are String.
	''' </summary>
	Public vitpresente, lectureOK As Boolean
	Public ret As Integer ' retour lectecurcps140 en mode d'emission
	Public l_agepoids, l_age, l_poids, l_saut As String
	
	Public dyna_patient As DAO.Recordset
	
    ''' <summary>
    ''' indm selects the beneficiary, and it must be a valid index into both VITALE.benef and
    ''' VITALE.cbenef. Each call adds one more entry, so calling twice for the same beneficiary
    ''' creates two entries.
    ''' </summary>
    Public Sub conversionmutuelle131140(ByRef indm As Short)
        Dim k, nbacc As Short

        ' The count is raised first so that ReDim Preserve sets the array's upper bound to the new
        ' count, which places the new entry at index nbmutuelle while keeping the earlier ones.
        ' Example: a count of 1 becomes 2, the bounds become 0 to 2, and the new block goes at
        ' index 2.
        VITALE.cbenef(indm).nbmutuelle = VITALE.cbenef(indm).nbmutuelle + 1
        ReDim Preserve VITALE.cbenef(indm).mutuelle(VITALE.cbenef(indm).nbmutuelle)
        ' Fields(5) gives indices 0 to 5, six slots, which matches the FieldsCount of 6 set next.
        ReDim Preserve VITALE.cbenef(indm).mutuelle(VITALE.cbenef(indm).nbmutuelle).Fields(5)
        VITALE.cbenef(indm).mutuelle(VITALE.cbenef(indm).nbmutuelle).FieldsCount = 6
        VITALE.cbenef(indm).mutuelle(VITALE.cbenef(indm).nbmutuelle).Type = 107

        ' The format "00000000" zero-pads a numeric value to eight digits, so "1234567" becomes
        ' "01234567".
        VITALE.cbenef(indm).mutuelle(VITALE.cbenef(indm).nbmutuelle).Fields(0) = Format(Trim(VITALE.benef(indm).Fields(7)), "00000000")
        VITALE.cbenef(indm).mutuelle(VITALE.cbenef(indm).nbmutuelle).Fields(1) = Trim(VITALE.benef(indm).Fields(8))
        VITALE.cbenef(indm).mutuelle(VITALE.cbenef(indm).nbmutuelle).Fields(2) = "32"
        VITALE.cbenef(indm).mutuelle(VITALE.cbenef(indm).nbmutuelle).Fields(3) = ""
        VITALE.cbenef(indm).mutuelle(VITALE.cbenef(indm).nbmutuelle).Fields(4) = ""
        VITALE.cbenef(indm).mutuelle(VITALE.cbenef(indm).nbmutuelle).Fields(5) = ""
        ' This only applies when Format left the value at seven characters, as it does for
        ' non-numeric text that it returns unchanged. In that case a leading zero is put in front
        ' of the trimmed source field.
        If Len(VITALE.cbenef(indm).mutuelle(VITALE.cbenef(indm).nbmutuelle).Fields(0)) = 7 Then
            VITALE.cbenef(indm).mutuelle(VITALE.cbenef(indm).nbmutuelle).Fields(0) = "0" & Trim(VITALE.benef(indm).Fields(7))
        End If
        nbacc = Val(VITALE.benef(indm).Fields(VITALE_NOMBRE_PERIODES_DROITS_AMO))
        ' The field at VITALE_NOMBRE_PERIODES_DROITS_AMO holds a period count, followed by two
        ' fields per period. This line reads the field just after those pairs: with 3 periods it
        ' reads offset 1 + 2×3 = 7 from the count. Val turns a blank field into 0, and Option
        ' Strict Off lets the Double result narrow to Short without a cast.
        nbacc = Val(VITALE.benef(indm).Fields(VITALE_NOMBRE_PERIODES_DROITS_AMO + 1 + 2 * Val(VITALE.benef(indm).Fields(VITALE_NOMBRE_PERIODES_DROITS_AMO))))
        ' Any nonzero nbacc is treated as True, and zero skips the block.
        If nbacc Then
            For k = VITALE_NOMBRE_PERIODES_DROITS_AMO + 2 * Val(VITALE.benef(indm).Fields(VITALE_NOMBRE_PERIODES_DROITS_AMO)) + 1 + 1 To VITALE_NOMBRE_PERIODES_DROITS_AMO + 2 * Val(VITALE.benef(indm).Fields(VITALE_NOMBRE_PERIODES_DROITS_AMO)) + 1 + 1 + 2 * nbacc
            Next k
        End If

    End Sub
End Module
