' Saves the public instance fields of a class to a flat binary file and reads them back, with VB
' fixed-length attributes setting each field's byte size. sauverStructToFile walks the fields by
' reflection and passes each value or array element to sauverChampToFile, while ReadStructFromFile
' walks the same field list and rebuilds values through ReadValue. The file holds no header or
' field names, so the writer and reader must see the same fields in the same order.
Imports System.IO
Imports System.Reflection
Imports System.Text

Module DataUtil

    ''' <summary>
    ''' Writes one value at the width its type implies. A null value becomes zero, False or spaces,
    ''' so the record size never shifts. A string without VBFixedString, or a type outside this
    ''' list, writes nothing.
    ''' </summary>
    Public Sub sauverChampToFile(ByRef bw As BinaryWriter, ByRef fi As System.Reflection.FieldInfo, elementValue As Object, elementType As Type)

        If elementType Is GetType(String) Then
            ' The attribute is read from the field itself, so in a string array the same length
            ' applies to every element.
            Dim attr As VBFixedStringAttribute = TryCast(fi.GetCustomAttribute(GetType(VBFixedStringAttribute)), VBFixedStringAttribute)
            If attr IsNot Nothing Then
                Dim length As Integer = attr.Length
                Dim str As String = If(elementValue IsNot Nothing, elementValue.ToString(), "")
                ' Encodes first, then pads with spaces or cuts to the declared length in bytes. With length
                ' 5, "abc" becomes "abc  " and "abcdefg" becomes "abcde".
                Dim encoded() As Byte = Encoding.Default.GetBytes(str)
                Dim bytes(length - 1) As Byte
                For k As Integer = 0 To length - 1
                    bytes(k) = If(k < encoded.Length, encoded(k), CByte(32))
                Next
                bw.Write(bytes)
            End If
        ElseIf elementType Is GetType(Short) Then
            bw.Write(If(elementValue IsNot Nothing, CType(elementValue, Short), 0S))
        ElseIf elementType Is GetType(Integer) Then
            bw.Write(If(elementValue IsNot Nothing, CType(elementValue, Integer), 0I))
        ElseIf elementType Is GetType(Long) Then
            bw.Write(If(elementValue IsNot Nothing, CType(elementValue, Long), 0L))
        ElseIf elementType Is GetType(Double) Then
            bw.Write(If(elementValue IsNot Nothing, CType(elementValue, Double), 0.0))
        ElseIf elementType Is GetType(Boolean) Then
            bw.Write(If(elementValue IsNot Nothing, CType(elementValue, Boolean), False))
        End If

    End Sub

    ''' <summary>
    ''' Writes obj's fields, in GetFields order, into a new file, replacing any file already at that
    ''' path.
    ''' </summary>
    Public Sub sauverStructToFile(Of T As Class)(filePath As String, obj As T)
        Dim objType = GetType(T)
        Using fs = New FileStream(filePath, FileMode.Create, FileAccess.Write)
            Using bw = New BinaryWriter(fs, Encoding.Default)

                Dim objFields = objType.GetFields(Reflection.BindingFlags.Instance Or Reflection.BindingFlags.Public)
                For Each fi As System.Reflection.FieldInfo In objFields
                    Dim fieldType = fi.FieldType
                    Dim fieldValue = fi.GetValue(obj)

                    Dim arrayAttr = TryCast(fi.GetCustomAttribute(GetType(VBFixedArrayAttribute)), VBFixedArrayAttribute)
                    If arrayAttr Is Nothing Then
                        sauverChampToFile(bw, fi, fieldValue, fieldType)
                    Else
                        Dim arr As Array = TryCast(fieldValue, Array)
                        Dim elementType = fieldType.GetElementType()
                        ' Bounds holds upper bounds. VBFixedArray(4) writes five elements, 0 to 4,
                        ' and VBFixedArray(1, 2) writes 2 × 3 = 6 elements row by row, with j
                        ' varying fastest.
                        For i As Integer = 0 To arrayAttr.Bounds(0)
                            If arrayAttr.Bounds.Length > 1 Then
                                For j As Integer = 0 To arrayAttr.Bounds(1)
                                    ' A shorter or null array gets Nothing for its missing slots,
                                    ' so the padded defaults keep the block at its declared size.
                                    ' Elements beyond the bounds are dropped.
                                    Dim value = If(arr IsNot Nothing AndAlso i <= arr.GetUpperBound(0) AndAlso j <= arr.GetUpperBound(1),
                                                    arr.GetValue(i, j), Nothing)
                                    sauverChampToFile(bw, fi, value, elementType)
                                Next
                            Else
                                Dim value = If(arr IsNot Nothing AndAlso i < arr.Length, arr.GetValue(i), Nothing)
                                sauverChampToFile(bw, fi, value, elementType)
                            End If
                        Next
                    End If
                Next

            End Using
        End Using
    End Sub

    ''' <summary>
    ''' Rebuilds a T by reading the fields in the same order and sizes the writer produced. Any
    ''' exception, such as a missing file, a stream that ends early or an unsupported type, returns
    ''' Nothing instead of a partial object.
    ''' </summary>
    Public Function ReadStructFromFile(Of T As Class)(filePath As String) As T

        Try
            Dim objType = GetType(T)
            Dim obj As T = Activator.CreateInstance(objType)

            Using fs = New FileStream(filePath, FileMode.Open, FileAccess.Read)
                ' String fields are read as raw bytes and decoded in ReadValue with
                ' Encoding.Default, so this reader's ASCII encoding plays no part in them.
                Using br = New BinaryReader(fs, Encoding.ASCII)

                    Dim objFields = objType.GetFields(Reflection.BindingFlags.Instance Or Reflection.BindingFlags.Public)
                    For Each fi In objFields
                        Dim arrayAttr = TryCast(fi.GetCustomAttribute(GetType(VBFixedArrayAttribute)), VBFixedArrayAttribute)
                        If arrayAttr IsNot Nothing Then
                            Dim elementType = fi.FieldType.GetElementType()

                            If arrayAttr.Bounds.Length = 1 Then
                                ' Array sizes come from the attribute rather than the file, which
                                ' matches the element count the writer emitted.
                                Dim arr = Array.CreateInstance(elementType, arrayAttr.Bounds(0) + 1)
                                For j As Integer = 0 To arrayAttr.Bounds(0)
                                    arr.SetValue(ReadValue(br, elementType, fi), j)
                                Next
                                fi.SetValue(obj, arr)
                            ElseIf arrayAttr.Bounds.Length = 2 Then
                                Dim arr = Array.CreateInstance(elementType, arrayAttr.Bounds(0) + 1, arrayAttr.Bounds(1) + 1)
                                For j As Integer = 0 To arrayAttr.Bounds(0)
                                    For k As Integer = 0 To arrayAttr.Bounds(1)
                                        arr.SetValue(ReadValue(br, elementType, fi), j, k)
                                    Next
                                Next
                                fi.SetValue(obj, arr)
                            Else
                                Throw New NotSupportedException("Plus de 2 dimensions non supportées.")
                            End If
                        Else
                            fi.SetValue(obj, ReadValue(br, fi.FieldType, fi))
                        End If
                    Next

                End Using
            End Using

            Return obj
        Catch ex As Exception
            Return Nothing
        End Try

    End Function

    ''' <summary>
    ''' Consumes exactly the bytes sauverChampToFile wrote for this type. fi is used only to find a
    ''' fixed string length.
    ''' </summary>
    Private Function ReadValue(br As BinaryReader, valueType As Type, fi As System.Reflection.FieldInfo) As Object
        If valueType Is GetType(String) Then
            Dim attr = TryCast(fi.GetCustomAttribute(GetType(VBFixedStringAttribute)), VBFixedStringAttribute)
            ' Without the attribute, no bytes are read, matching the writer.
            Dim length = If(attr IsNot Nothing, attr.Length, 0)
            Dim bin = br.ReadBytes(length)
            ' TrimEnd strips the padding, so "abc  " comes back as "abc". Trailing spaces that
            ' were in the original value are lost the same way.
            Return Encoding.Default.GetString(bin).TrimEnd()

        ElseIf valueType Is GetType(Short) Then
            Return CType(br.ReadInt16(), Short)

        ElseIf valueType Is GetType(Integer) Then
            Return br.ReadInt32()

        ElseIf valueType Is GetType(Long) Then
            Return br.ReadInt64()

        ElseIf valueType Is GetType(Double) Then
            Return br.ReadDouble()

        ElseIf valueType Is GetType(Boolean) Then
            Return br.ReadBoolean()

        Else
            ' The writer skips such types silently. Here the exception ends the read and makes
            ' ReadStructFromFile return Nothing.
            Throw New NotSupportedException("Type non pris en charge à la lecture : " & valueType.Name)
        End If
    End Function

    ''' <summary>
    ''' Reads the field nomChamp as a fixed string from br's current position, using that field's
    ''' declared length. Unlike ReadValue, Trim also removes leading spaces, and a field without the
    ''' attribute reads zero bytes and yields an empty string.
    ''' </summary>
    Public Function getChampStruct(ByRef br As BinaryReader, t As Type, nomChamp As String) As String
        Dim attrs = t.GetField(nomChamp).GetCustomAttributes(GetType(VBFixedStringAttribute), False)
        Dim l = If(attrs.Length > 0, CType(attrs(0), VBFixedStringAttribute).Length, 0)
        Return Encoding.Default.GetString(br.ReadBytes(l)).Trim()
    End Function

End Module
