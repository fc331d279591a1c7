' Works out the reimbursement rate, the justification code and a status for a claim line by
' splitting its coverage code into a leading category digit and a four-digit act code. Categories
' 1 to 3 must carry an ALD flag first, while 0, 4, 5 and 6 go straight to the act code. Most act
' codes set fixed rates here; others pass the call on to traitsncf42 or traittgen, which fill the
' same ByRef outputs. A status of 1 means success, -12 a bad ALD flag and -7 an unknown category
' or act code. Option Compare Text makes every string test case-insensitive, so "o" matches "O".
Option Compare Text
Option Strict Off
Option Explicit On

Imports VB = Microsoft.VisualBasic
Imports Microsoft.VisualBasic.Compatibility
Partial Module Tauremb

	Public Function traitt42(ByRef t42regimpat As Object, ByRef t42typs As Object, ByRef t42cc As Object, ByRef t42ald As Object, ByRef t42acc As Object, ByRef t42date As Object, ByRef t42presta As Object, ByRef t42specia As Object, ByRef tauxt42 As Object, ByRef tauxcomt42 As Object, ByRef justt42 As Object) As Short
		Dim wcat As New VB6.FixedLengthString(1)
		Dim wcod As New VB6.FixedLengthString(4)
		' The code is padded to five digits first, so 401 becomes "00401", giving category "0" and
		' act code "0401".
		wcat.Value = VB.Left(VB6.Format(t42cc, "00000"), 1)
		wcod.Value = VB.Right(VB6.Format(t42cc, "00000"), 4)

		Select Case wcat.Value

			Case "1", "2", "3"

				' Categories 1 to 3 need an explicit ALD answer, so an empty flag is rejected with
				' -12.
				If t42ald = "" Then
					tauxt42 = 0
					justt42 = 0
					traitt42 = -12
					Exit Function
				End If

				Select Case t42ald
					' With ALD set to "O", the line is paid at 100% with justification 4, and the
					' act code is never looked at.
					Case "O"
						tauxt42 = 100
						justt42 = 4S
						traitt42 = 1
						Exit Function
					' Only "N" goes on to the act-code dispatch; any other value is rejected with
					' -12.
					Case "N"
						'suite
					Case Else
						tauxt42 = 0
						justt42 = 0
						traitt42 = -12
						Exit Function
				End Select

			Case "0", "4", "5", "6"
				'suite
			Case Else
				tauxt42 = 0
				justt42 = 0
				traitt42 = -7
				Exit Function
		End Select

		Select Case wcod.Value

			Case "0400"
				'validée qd Hôpital non public
				If t42presta = "HN" Then
					tauxt42 = 0
					justt42 = 0S
					traitt42 = 1
					Exit Function
				End If
				If prestaT21X(1, VB.Trim(t42presta)) Then
					'si présent dans type 21 tarif à 100%
					tauxt42 = 100
					justt42 = 0S
					traitt42 = 1
					Exit Function
				End If
				'Sinon tarif à 75%
				tauxt42 = 75
				justt42 = 0S
				traitt42 = 1
				Exit Function

			Case "0401"
				'Timbre séjour chirurgical -  présent ds T20 : 100%
				If speciaT20X(1, VB.Val(t42specia)) Then
					tauxt42 = 100
					justt42 = 0S
					traitt42 = 1
					Exit Function
				End If
				'Si forfait à 95 euros, présent ds T21 : 100%
				If prestaT21X(2, CStr(t42presta)) Then
					tauxt42 = 100
					justt42 = 0S
					traitt42 = 1
					Exit Function
				End If
				' When neither table matches, the rate and justification come from traitsncf42,
				' using coverage code "00100".
				traitt42 = traitsncf42("00100", t42typs, t42presta, tauxt42, justt42)
				Exit Function

			Case "0402"
				'Frais de dossier à 30 euros - dans cat: 22 et sp 64 (T20) à 100%
				If speciaT20X(2, VB.Val(t42specia)) Then
					If prestaT21X(3, VB.Trim(t42presta)) Then
						tauxt42 = 75
						justt42 = 0S
						traitt42 = 1
						Exit Function
					Else
						tauxt42 = 100
						justt42 = 0S
						traitt42 = 1
						Exit Function
					End If
				End If
				tauxt42 = 100
				justt42 = 0S
				traitt42 = 1
				Exit Function

			Case "0403"
				'Supplément de ligne et frais annexes divers - ticket modérateur
				traitt42 = traitsncf42("00100", t42typs, t42presta, tauxt42, justt42)
				Exit Function

			Case "0404", "0405"
				tauxt42 = 100
				justt42 = 5S
				traitt42 = 1
				Exit Function

			Case "0406"
				' Codes 0406 to 0413 are rerouted to the general rule with regime 1 and a fixed
				' coverage code. For example, 0409 and 0410 both map to "00104".
				wregimpat = 1
				wcodcouv = "00102"
				traitt42 = traittgen(wregimpat, t42typs, wcodcouv, t42ald, t42acc, t42date, t42presta, t42specia, tauxt42, tauxcomt42, justt42)
				Exit Function

			Case "0407"
				wregimpat = 1
				wcodcouv = "00106"
				traitt42 = traittgen(wregimpat, t42typs, wcodcouv, t42ald, t42acc, t42date, t42presta, t42specia, tauxt42, tauxcomt42, justt42)
				Exit Function

			Case "0408"
				wregimpat = 1
				wcodcouv = "00105"
				traitt42 = traittgen(wregimpat, t42typs, wcodcouv, t42ald, t42acc, t42date, t42presta, t42specia, tauxt42, tauxcomt42, justt42)
				Exit Function

			Case "0409", "0410"
				wregimpat = 1
				wcodcouv = "00104"
				traitt42 = traittgen(wregimpat, t42typs, wcodcouv, t42ald, t42acc, t42date, t42presta, t42specia, tauxt42, tauxcomt42, justt42)
				Exit Function

			Case "0411"
				wregimpat = 1
				wcodcouv = "00105"
				traitt42 = traittgen(wregimpat, t42typs, wcodcouv, t42ald, t42acc, t42date, t42presta, t42specia, tauxt42, tauxcomt42, justt42)
				Exit Function

			Case "0412"
				wregimpat = 1
				wcodcouv = "00103"
				traitt42 = traittgen(wregimpat, t42typs, wcodcouv, t42ald, t42acc, t42date, t42presta, t42specia, tauxt42, tauxcomt42, justt42)
				Exit Function

			Case "0413"
				wregimpat = 1
				wcodcouv = "00107"
				traitt42 = traittgen(wregimpat, t42typs, wcodcouv, t42ald, t42acc, t42date, t42presta, t42specia, tauxt42, tauxcomt42, justt42)
				Exit Function

			Case "0414"
				tauxt42 = 100
				justt42 = 0S
				traitt42 = 1
				Exit Function

			Case "0415"
				tauxt42 = 100
				justt42 = 5S
				traitt42 = 1
				Exit Function

			' An unknown act code returns -7, the same status as an unknown category.
			Case Else
				tauxt42 = 0
				justt42 = 0
				traitt42 = -7
				Exit Function
		End Select
	End Function

	Public Function traitt32(ByRef t32regimpat As Object, ByRef t32typs As Object, ByRef t32cc As Object, ByRef t32ald As Object, ByRef t32acc As Object, ByRef t32date As Object, ByRef t32presta As Object, ByRef t32specia As Object, ByRef tauxt32 As Object, ByRef tauxcomt32 As Object, ByRef justt32 As Object) As Short

		' The regime argument is ignored: 99 is always passed, along with the raw coverage code,
		' and traittgen's status becomes the result.
		traitt32 = traittgen(99, t32typs, t32cc, t32ald, t32acc, t32date, t32presta, t32specia, tauxt32, tauxcomt32, justt32)

	End Function


End Module
