' Derives a 20-digit number and a two-digit key from a first name, a NIR with its key and a
' six-digit birth date. calculer_insc checks the inputs and builds a 29-character message from the
' normalized name, the date and the NIR. It hashes that message with SHA256, reads the first 16
' hex digits through hextoint as one integer, and takes a modulo-97 key.
Option Strict Off
Option Explicit On
Imports LordeRia
Imports Microsoft.VisualBasic.Compatibility

Module insc

	''' <summary>
	''' Digit characters give 0 to 9 and 'a' to 'f' give 10 to 15. Any code outside the cases
	''' returns 0 because c_0 is never assigned.
	''' </summary>
	Public Function hextoint(ByRef entree As Short) As Short
		Dim c_0 As Short


		Select Case entree
			Case Asc("0") To Asc(";")
				hextoint = entree - Asc("0")
			Case Asc("a") To Asc("f")
				hextoint = entree - Asc("a") + 10
			Case Else
				hextoint = c_0 'erreur
		End Select

	End Function

	Public Function calculer_insc(ByRef prenom As String, ByRef NIR As String, ByRef clenir As String, ByRef Datenaissance As String, ByRef insc As String, ByRef cle As String) As Boolean
		' Fixed-length strings pad with spaces or truncate, so the message is always 10+6+13 = 29
		' characters.
		Dim num_7 As VB6.FixedLengthString = New VB6.FixedLengthString(10)
		Dim datenaiss_6 As VB6.FixedLengthString = New VB6.FixedLengthString(6)
		Dim identite_13 As VB6.FixedLengthString = New VB6.FixedLengthString(13)
		Dim message_29 As VB6.FixedLengthString = New VB6.FixedLengthString(29)
		Dim hash As String
		Dim res16 As Short
		Dim resint As Object
		Dim puiss16 As Object
		Dim reste_97 As Object
		Dim chiffre As Integer
		Dim i As Integer
		Dim hashio(16) As Short

		resint = CDec(0)
		reste_97 = CDec(0)

		calculer_insc = False

		If Len(NIR) <> 13 Then Exit Function

		If Len(clenir) <> 2 Then Exit Function

		If Len(Datenaissance) <> 6 Then Exit Function

		If Not IsNumeric(Datenaissance) Then Exit Function

		If Not IsNumeric(clenir) Then Exit Function
		' A result of -1 rejects the NIR and key and clears insc. The earlier checks return False
		' and leave insc and cle as they were.
		If controlecleassure(NIR, CShort(Val(clenir))) = -1 Then
			insc = ""
			Exit Function
		End If
		num_7.Value = Left(normalizepourinsc(prenom), 10)
		datenaiss_6.Value = Datenaissance
		identite_13.Value = NIR
		message_29.Value = num_7.Value & datenaiss_6.Value & identite_13.Value
		hash = SHA256(message_29.Value)
		insc = 0

		' Digit i is weighted 16^(16-i), so resint is the first 16 hex digits read as an unsigned
		' number. Its maximum, 18446744073709551615, has 20 digits, and Decimal holds it where
		' Long would overflow.
		For i = 1 To 16
			puiss16 = CDec(1)
			For res16 = 1 To 16 - i
				puiss16 = puiss16 * 16
			Next 'puissance
			hashio(i) = hextoint(Asc(Mid$(hash, i, 1)))
			resint = resint + puiss16 * CDec(hashio(i))
		Next 'i
		insc = Right("00000000000000000000" & resint, 20)
		' resint minus 97 times its floored quotient is the remainder 0 to 96, so cle runs from 01
		' to 97. For first digits 000000000000001f, resint is 31 and cle is 66.
		reste_97 = 97 * CDec(Int(resint / 97))
		chiffre = CInt(CDec(resint - reste_97))
		cle = VB6.Format(97 - chiffre, "00")
		calculer_insc = True

	End Function

	''' <summary>
	''' The SHA-256 digest of the message's characters (upper-case letters and digits, one byte each), as 64 lowercase hex digits,
	''' which calculer_insc reads with hextoint.
	''' </summary>
	Public Function SHA256(ByVal message As String) As String
		' ASCII encoding turns any non-ASCII character into '?' before hashing.
		Dim octets() As Byte = System.Text.Encoding.ASCII.GetBytes(message)
		Dim empreinte() As Byte = System.Security.Cryptography.SHA256.Create().ComputeHash(octets)
		Dim resultat As New System.Text.StringBuilder
		For Each b As Byte In empreinte
			resultat.Append(b.ToString("x2"))
		Next
		Return resultat.ToString()
	End Function

	Public Function normalizepourinsc(ByRef entree) As String
		Dim resultat As String
		Dim c As String
		Dim i As Integer
		Dim S As String

		' UCase runs before the replacements, so only upper-case accented letters are listed.
		' Marie-Hélène ends as MARIEHELENE, of which calculer_insc keeps MARIEHELEN.
		S = Replace(entree, " ", "", 1, -1, CompareMethod.Binary)
		S = UCase(S)

		' suppression des autres accents
		S = Replace(S, "È", "E", 1, -1, CompareMethod.Binary)
		S = Replace(S, "É", "E", 1, -1, CompareMethod.Binary)
		S = Replace(S, "Ê", "E", 1, -1, CompareMethod.Binary)
		S = Replace(S, "Ë", "E", 1, -1, CompareMethod.Binary)
		S = Replace(S, "À", "A", 1, -1, CompareMethod.Binary)
		S = Replace(S, "Á", "A", 1, -1, CompareMethod.Binary)
		S = Replace(S, "Â", "A", 1, -1, CompareMethod.Binary)
		S = Replace(S, "Ã", "A", 1, -1, CompareMethod.Binary)
		S = Replace(S, "Ä", "A", 1, -1, CompareMethod.Binary)
		S = Replace(S, "Å", "A", 1, -1, CompareMethod.Binary)
		S = Replace(S, "Æ", "A", 1, -1, CompareMethod.Binary)
		S = Replace(S, "Ð", "D", 1, -1, CompareMethod.Binary)
		S = Replace(S, "ð", "D", 1, -1, CompareMethod.Binary)
		S = Replace(S, "Ò", "O", 1, -1, CompareMethod.Binary)
		S = Replace(S, "Ó", "O", 1, -1, CompareMethod.Binary)
		S = Replace(S, "Ô", "O", 1, -1, CompareMethod.Binary)
		S = Replace(S, "Õ", "O", 1, -1, CompareMethod.Binary)
		S = Replace(S, "Ö", "O", 1, -1, CompareMethod.Binary)
		S = Replace(S, "Ø", "O", 1, -1, CompareMethod.Binary)
		S = Replace(S, "Ý", "Y", 1, -1, CompareMethod.Binary)
		S = Replace(S, "Ç", "C", 1, -1, CompareMethod.Binary)
		S = Replace(S, "Ì", "I", 1, -1, CompareMethod.Binary)
		S = Replace(S, "Í", "I", 1, -1, CompareMethod.Binary)
		S = Replace(S, "Î", "I", 1, -1, CompareMethod.Binary)
		S = Replace(S, "Ï", "I", 1, -1, CompareMethod.Binary)
		S = Replace(S, "Ñ", "N", 1, -1, CompareMethod.Binary)
		S = Replace(S, "Ù", "U", 1, -1, CompareMethod.Binary)
		S = Replace(S, "Ú", "U", 1, -1, CompareMethod.Binary)
		S = Replace(S, "Û", "U", 1, -1, CompareMethod.Binary)
		S = Replace(S, "Ü", "U", 1, -1, CompareMethod.Binary)
		S = Replace(S, "ß", "B", 1, -1, CompareMethod.Binary)
		S = Replace(S, "Š", "S", 1, -1, CompareMethod.Binary)
		S = Replace(S, "Ÿ", "Y", 1, -1, CompareMethod.Binary)
		resultat = ""
		For i = 1 To Len(S)
			c = Mid(S, i, 1)
			' Anything outside A to Z and 0 to 9, such as hyphens or letters without a mapping
			' above, is dropped.
			Select Case c
				Case "A" To "Z", "0" To "9"
					resultat = resultat & c
				Case Else
					'contient un accent ou un car non alphanum
					resultat = resultat
			End Select
		Next

		resultat = Replace(resultat, " ", "", 1, -1, CompareMethod.Binary)

		normalizepourinsc = resultat
	End Function

End Module
