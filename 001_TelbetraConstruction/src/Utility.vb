''' <summary>Die Utility-Klasse bietet eine Reihe von Hilfsmethoden</summary>
<System.CLSCompliant(False)>
Public NotInheritable Class Utility
    ''' <summary>
    ''' All members are Shared, so an instance carries no state. The byte format written here holds
    ''' no lengths, counts or type tags. A reader must already know each shape and element size, and
    ''' every Serialize overload must walk its elements in the same order as the matching
    ''' Deserialize overload.
    ''' </summary>
    Public Sub New()
    End Sub
    ''' <summary>Ein Generic Template, um einen Referenztype mit einer einzeiligen Code-Anweisung zu erzeugen.</summary>
    ''' <typeparam name="T">Referenztype.</typeparam>
    ''' <param name="object">Objekt, das dem Referenztype zugewiesen ist.</param>
    Public Shared Sub Initialize(Of T As New)(ByRef [object] As T)
        ' The variable is always replaced by a new instance, even if it already held one.
        [object] = Activator.CreateInstance(Of T)()
    End Sub
    ''' <summary>Legt alle Elemente der Liste explizit fest.</summary>
    ''' <param name="objects">Eine Liste mit booleschen Werten.</param>
    Public Shared Sub Initialize(ByVal objects As List(Of Boolean))
        If Not objects Is Nothing Then
            ' This fills from the current Count up to Capacity with False and never grows the
            ' capacity. For example, a list created with capacity 8 and holding 3 items gets 5
            ' entries added. A list with Count equal to Capacity is left unchanged.
            For i As Integer = objects.Count To objects.Capacity - 1 Step 1
                objects.Add(False)
            Next
        End If
    End Sub
    ''' <summary>Legt alle Elemente der Liste explizit fest.</summary>
    ''' <param name="objects">Eine Liste mit Referenztypen.</param>
    ''' <remarks>Sämtliche Elemente der Liste werden mit einer einzeiligen Code-Anweisung erzeugt.</remarks>
    Public Shared Sub Initialize(Of T As New)(ByVal objects As List(Of T))
        If Not objects Is Nothing Then
            ' Existing Nothing entries are replaced and new instances are appended until Count
            ' equals Capacity. Existing non-Nothing entries are kept.
            For i As Integer = 0 To objects.Capacity - 1 Step 1
                If i < objects.Count Then
                    If objects(i) Is Nothing Then
                        objects(i) = Activator.CreateInstance(Of T)()
                    End If
                Else
                    objects.Add(Activator.CreateInstance(Of T)())
                End If
            Next
        End If
    End Sub
    ''' <summary>Legt alle Elemente des Arrays explizit fest.</summary>
    ''' <param name="objects">Ein Array aus Referenztypen.</param>
    ''' <remarks>Sämtliche Elemente des Arrays werden mit einer einzeiligen Code-Anweisung erzeugt.</remarks>
    Public Shared Sub Initialize(Of T As New)(ByVal objects() As T)
        If Not objects Is Nothing Then
            For i As Integer = 0 To objects.GetUpperBound(0) Step 1
                ' Only Nothing slots get a new instance. For a value type T the check never holds,
                ' so the array is left unchanged.
                If objects(i) Is Nothing Then
                    objects(i) = Activator.CreateInstance(Of T)()
                End If
            Next
        End If
    End Sub
    ''' <summary>Legt alle Elemente des Arrays explizit fest.</summary>
    ''' <param name="objects">Ein Array aus Referenztypen.</param>
    ''' <remarks>Sämtliche Elemente des Arrays werden mit einer einzeiligen Code-Anweisung erzeugt.</remarks>
    Public Shared Sub Initialize(Of T As New)(ByVal objects(,) As T)
        If Not objects Is Nothing Then
            For i As Integer = 0 To objects.GetUpperBound(0) Step 1
                For j As Integer = 0 To objects.GetUpperBound(1) Step 1
                    If objects(i, j) Is Nothing Then
                        objects(i, j) = Activator.CreateInstance(Of T)()
                    End If
                Next
            Next
        End If
    End Sub
    ''' <summary>Legt alle Elemente des Arrays explizit fest.</summary>
    ''' <param name="objects">Ein Array aus Referenztypen.</param>
    ''' <remarks>Sämtliche Elemente des Arrays werden mit einer einzeiligen Code-Anweisung erzeugt.</remarks>
    Public Shared Sub Initialize(Of T As New)(ByVal objects(,,) As T)
        If Not objects Is Nothing Then
            For i As Integer = 0 To objects.GetUpperBound(0) Step 1
                For j As Integer = 0 To objects.GetUpperBound(1) Step 1
                    For k As Integer = 0 To objects.GetUpperBound(2) Step 1
                        If objects(i, j, k) Is Nothing Then
                            objects(i, j, k) = Activator.CreateInstance(Of T)()
                        End If
                    Next
                Next
            Next
        End If
    End Sub
    ''' <summary>Legt alle Elemente des Arrays explizit fest.</summary>
    ''' <param name="objects">Ein Array aus Referenztypen.</param>
    ''' <param name="value">Ein Standardwert.</param>
    Public Shared Sub Initialize(Of T)(ByVal objects() As T, ByVal value As T)
        If Not objects Is Nothing Then
            For i As Integer = 0 To objects.GetUpperBound(0) Step 1
                ' Every empty slot receives the same value. For a reference type, all those slots
                ' share one instance.
                If objects(i) Is Nothing Then
                    objects(i) = value
                End If
            Next
        End If
    End Sub
    ''' <summary>Legt alle Elemente des Arrays explizit fest.</summary>
    ''' <param name="objects">Ein Array aus Referenztypen.</param>
    ''' <param name="value">Ein Standardwert.</param>
    Public Shared Sub Initialize(Of T)(ByVal objects(,) As T, ByVal value As T)
        If Not objects Is Nothing Then
            For i As Integer = 0 To objects.GetUpperBound(0) Step 1
                For j As Integer = 0 To objects.GetUpperBound(1) Step 1
                    If objects(i, j) Is Nothing Then
                        objects(i, j) = value
                    End If
                Next
            Next
        End If
    End Sub
    ''' <summary>Legt alle Elemente des Arrays explizit fest.</summary>
    ''' <param name="objects">Ein Array aus Referenztypen.</param>
    ''' <param name="value">Ein Standardwert.</param>
    Public Shared Sub Initialize(Of T)(ByVal objects(,,) As T, ByVal value As T)
        If Not objects Is Nothing Then
            For i As Integer = 0 To objects.GetUpperBound(0) Step 1
                For j As Integer = 0 To objects.GetUpperBound(1) Step 1
                    For k As Integer = 0 To objects.GetUpperBound(2) Step 1
                        If objects(i, j, k) Is Nothing Then
                            objects(i, j, k) = value
                        End If
                    Next
                Next
            Next
        End If
    End Sub
    ''' <summary>Legt alle Elemente des Arrays explizit fest.</summary>
    ''' <param name="objects">Ein Array aus Referenztypen.</param>
    ''' <param name="value">Ein Standardwert.</param>
    Public Shared Sub Initialize(Of T)(ByVal objects(,,,) As T, ByVal value As T)
        If Not objects Is Nothing Then
            For i As Integer = 0 To objects.GetUpperBound(0) Step 1
                For j As Integer = 0 To objects.GetUpperBound(1) Step 1
                    For k As Integer = 0 To objects.GetUpperBound(2) Step 1
                        For l As Integer = 0 To objects.GetUpperBound(3) Step 1
                            If objects(i, j, k, l) Is Nothing Then
                                objects(i, j, k, l) = value
                            End If
                        Next
                    Next
                Next
            Next
        End If
    End Sub
    ''' <summary>Kopiert alle Elemente eines Arrays aus Zeichenkettentypen in ein anderes Array aus Zeichekettentypen.</summary>
    ''' <param name="source">Das Quell-Array.</param>
    ''' <param name="target">Das Ziel-Array.</param>
    ''' <remarks>Quell- und Ziel-Array haben die gleiche Struktur und Dimensionierung.</remarks>
    Public Overloads Shared Sub Clone(ByVal source As String(), ByVal target As String())
        If source Is Nothing Then Throw New ArgumentNullException("source")
        If target Is Nothing Then Throw New ArgumentNullException("target")
        ' Only the total element count is compared. Target elements past the source length keep
        ' their values.
        If source.Length > target.Length Then Throw New ArgumentOutOfRangeException("source")
        For i As Integer = 0 To source.GetUpperBound(0)
            target(i) = source(i)
        Next
    End Sub
    ''' <summary>Kopiert alle Elemente eines 2D-Arrays aus Zeichenkettentypen in 2D-Array aus Zeichenkettentypen.</summary>
    ''' <param name="source">Das Quell-Array.</param>
    ''' <param name="target">Das Ziel-Array.</param>
    ''' <remarks>Quell- und Ziel-Array haben die gleiche Struktur und Dimensionierung.</remarks>
    Public Overloads Shared Sub Clone(ByVal source As String(,), ByVal target As String(,))
        If source Is Nothing Then Throw New ArgumentNullException("source")
        If target Is Nothing Then Throw New ArgumentNullException("target")
        If source.Length > target.Length Then Throw New ArgumentOutOfRangeException("source")
        ' The target is indexed with the source's indices, so each target dimension must be at
        ' least as long as the matching source dimension. If not, indexing throws
        ' IndexOutOfRangeException even when the total count fits.
        For zDimension As Integer = 0 To source.GetUpperBound(0)
            For sDimension As Integer = 0 To source.GetUpperBound(1)
                target(zDimension, sDimension) = source(zDimension, sDimension)
            Next
        Next
    End Sub
    ''' <summary>Kopiert alle Elemente eines 3D-Arrays aus Zeichenkettentypen in ein 3D-Array aus Zeichenkettentypen.</summary>
    ''' <param name="source">Das Quell-Array.</param>
    ''' <param name="target">Das Ziel-Array.</param> 
    ''' <remarks>Quell- und Ziel-Array haben die gleiche Struktur und Dimensionierung.</remarks>
    Public Overloads Shared Sub Clone(ByVal source As String(,,), ByVal target As String(,,))
        If source Is Nothing Then Throw New ArgumentNullException("source")
        If target Is Nothing Then Throw New ArgumentNullException("target")
        If source.Length > target.Length Then Throw New ArgumentOutOfRangeException("source")
        ' Each target dimension must be at least as long as the matching source dimension. The
        ' Length check above only compares total counts.
        For zDimension As Integer = 0 To source.GetUpperBound(0)
            For sDimension As Integer = 0 To source.GetUpperBound(1)
                For tDimension As Integer = 0 To source.GetUpperBound(2)
                    target(zDimension, sDimension, tDimension) = source(zDimension, sDimension, tDimension)
                Next
            Next
        Next
    End Sub
    ''' <summary>Kopiert alle Elemente eines Arrays aus Referenztypen in ein anderes Array aus Referenztypen.</summary>
    ''' <typeparam name="T">Referenztype.</typeparam>
    ''' <param name="source">Das Quell-Array.</param>
    ''' <param name="target">Das Ziel-Array.</param>
    ''' <remarks>Quell- und Ziel-Array haben die gleiche Struktur und Dimensionierung.</remarks>
    Public Overloads Shared Sub Clone(Of T As ISimpleCloneable(Of T))(ByVal source() As T, ByVal target() As T)
        If source Is Nothing Then Throw New ArgumentNullException("source")
        If target Is Nothing Then Throw New ArgumentNullException("target")
        If source.Length > target.Length Then Throw New ArgumentOutOfRangeException("source")
        For i As Integer = 0 To source.GetUpperBound(0)
            ' A null source element stops the copy with its index in the parameter name, for
            ' example "source(2)". Elements before it have already been written to target.
            If source(i) Is Nothing Then Throw New ArgumentNullException("source(" & i.ToString & ")")
            target(i) = source(i).Clone()
        Next
    End Sub
    ''' <summary>Kopiert alle Elemente eines 2D-Arrays aus Referenztypen in 2D-Array aus gleichen Referenztypen.</summary>
    ''' <typeparam name="T">Referenztype.</typeparam>
    ''' <param name="source">Das Quell-Array.</param>
    ''' <param name="target">Das Ziel-Array.</param>
    ''' <remarks>Quell- und Ziel-Array haben die gleiche Struktur und Dimensionierung.</remarks>
    Public Overloads Shared Sub Clone(Of T As ISimpleCloneable(Of T))(ByVal source(,) As T, ByVal target(,) As T)
        If source Is Nothing Then Throw New ArgumentNullException("source")
        If target Is Nothing Then Throw New ArgumentNullException("target")
        If source.Length > target.Length Then Throw New ArgumentOutOfRangeException("source")
        For i As Integer = 0 To source.GetUpperBound(0)
            For j As Integer = 0 To source.GetUpperBound(1)
                ' A null element throws with both indices in the parameter name, for example
                ' "source(1, 4)". Earlier cells are already copied.
                If source(i, j) Is Nothing Then Throw New ArgumentNullException("source(" & i.ToString & ", " & j.ToString & ")")
                target(i, j) = source(i, j).Clone()
            Next
        Next
    End Sub
    ''' <summary>Kopiert alle Elemente eines 3D-Arrays aus Referenztypen in 3D-Array aus gleichen Referenztypen.</summary>
    ''' <typeparam name="T">Referenztype.</typeparam>
    ''' <param name="source">Das Quell-Array.</param>
    ''' <param name="target">Das Ziel-Array.</param>
    ''' <remarks>Quell- und Ziel-Array haben die gleiche Struktur und Dimensionierung.</remarks>
    Public Overloads Shared Sub Clone(Of T As ISimpleCloneable(Of T))(ByVal source(,,) As T, ByVal target(,,) As T)
        If source Is Nothing Then Throw New ArgumentNullException("source")
        If target Is Nothing Then Throw New ArgumentNullException("target")
        If source.Length > target.Length Then Throw New ArgumentOutOfRangeException("source")
        For i As Integer = 0 To source.GetUpperBound(0)
            For j As Integer = 0 To source.GetUpperBound(1)
                For k As Integer = 0 To source.GetUpperBound(2)
                    ' A null element throws with all three indices in the parameter name. Cells
                    ' visited before it are already copied.
                    If source(i, j, k) Is Nothing Then Throw New ArgumentNullException("source(" & i.ToString & ", " & j.ToString & ", " & k.ToString & ")")
                    target(i, j, k) = source(i, j, k).Clone()
                Next
            Next
        Next
    End Sub
    ''' <summary>Serialisiert einen FixedString.</summary>
    ''' <param name="value">FixedString.</param>
    ''' <returns>Bytefolge.</returns>
    Public Overloads Shared Function Serialize(ByVal value As Text.FixedString) As Byte()
        If value Is Nothing Then Throw New ArgumentNullException("value")
        ' This is written as the character array, 2 bytes per character, matching SizeOf for
        ' FixedString.
        Return Serialize(Of Char)(value.ToCharArray)
    End Function
    ''' <summary>Serialisiert eine FixedStringCollection.</summary>
    ''' <param name="value">FixedStringCollection.</param>
    ''' <returns>Bytefolge.</returns>
    Public Overloads Shared Function Serialize(ByVal value As Text.FixedStringCollection) As Byte()
        If value Is Nothing Then Throw New ArgumentNullException("value")
        Dim length As Integer = SizeOf(value)
        ' The list is presized to the total computed by SizeOf, so appending the strings does not
        ' reallocate.
        Dim result As New List(Of Byte)(length)
        For i As Integer = 0 To value.Count - 1
            result.AddRange(Serialize(value(i)))
        Next
        Return result.ToArray
    End Function
    ''' <summary>Serialisiert eine FixedStringArray2D.</summary>
    ''' <param name="value">FixedStringArray2D</param>
    ''' <returns>Bytefolge.</returns>
    Public Overloads Shared Function Serialize(ByVal value As Text.FixedStringArray2D) As Byte()
        If value Is Nothing Then Throw New ArgumentNullException("value")
        Dim length As Integer = SizeOf(value)
        Dim result As New List(Of Byte)(length)
        ' The first dimension varies fastest, the same order as the ITransformable and value-type
        ' 2D arrays. Deserialize for FixedStringArray2D walks the dimensions in this same order.
        For sDimension As Integer = 0 To value.SecondDimension.UpperBound
            For tDimension As Integer = 0 To value.FirstDimension.UpperBound
                result.AddRange(Serialize(value(tDimension, sDimension)))
            Next
        Next
        Return result.ToArray
    End Function
    ''' <summary>Serialisiert einen 1D-Wert.</summary>
    ''' <param name="value"></param>
    ''' <returns>Bytefolge.</returns>
    Public Overloads Shared Function Serialize(ByVal value As ITransformable) As Byte()
        If value Is Nothing Then Throw New ArgumentNullException("value")
        ' The object produces its own bytes. Their count should equal its SizeOf, since the stream
        ' readers rely on it.
        Return value.Serialize
    End Function
    ''' <summary>Serialisiert ein 1D-Array.</summary>
    ''' <param name="value"></param>
    ''' <returns>Bytefolge.</returns>
    Public Overloads Shared Function Serialize(ByVal value() As ITransformable) As Byte()
        If value Is Nothing Then Throw New ArgumentNullException("value")
        Dim upperBoundDim0 As Integer = value.GetUpperBound(0)
        ' SizeOf walks every element first and throws on a null item before any bytes are
        ' produced.
        Dim result As New List(Of Byte)(SizeOf(value))
        For i As Integer = 0 To upperBoundDim0 Step 1
            result.AddRange(Serialize(value(i)))
        Next
        Return result.ToArray
    End Function
    ''' <summary>Serialisiert ein 2D-Array.</summary>
    ''' <param name="value"></param>
    ''' <returns>Bytefolge.</returns>
    Public Overloads Shared Function Serialize(ByVal value(,) As ITransformable) As Byte()
        If value Is Nothing Then Throw New ArgumentNullException("value")
        Dim upperBoundDim0 As Integer = value.GetUpperBound(0)
        Dim upperBoundDim1 As Integer = value.GetUpperBound(1)
        Dim result As New List(Of Byte)(SizeOf(value))
        ' The first index varies fastest. For a 2 x 3 array the order is (0,0), (1,0), (0,1),
        ' (1,1), (0,2), (1,2). Deserialize for 2D arrays reads in the same order, and the two must
        ' stay in step.
        For j As Integer = 0 To upperBoundDim1 Step 1
            For i As Integer = 0 To upperBoundDim0 Step 1
                result.AddRange(Serialize(value(i, j)))
            Next
        Next
        Return result.ToArray
    End Function
    ''' <summary>Serialisiert ein 3D-Array.</summary>
    ''' <param name="value"></param>
    ''' <returns>Bytefolge.</returns>
    Public Overloads Shared Function Serialize(ByVal value(,,) As ITransformable) As Byte()
        If value Is Nothing Then Throw New ArgumentNullException("value")
        Dim upperBoundDim0 As Integer = value.GetUpperBound(0)
        Dim upperBoundDim1 As Integer = value.GetUpperBound(1)
        Dim upperBoundDim2 As Integer = value.GetUpperBound(2)
        ' The capacity comes from the summed element sizes, which also rejects null elements
        ' before serialization starts.
        Dim result As New List(Of Byte)(SizeOf(value))
        ' The first index varies fastest, then the second, then the third. This matches the order
        ' the 3D Deserialize overloads use.
        For k As Integer = 0 To upperBoundDim2 Step 1
            For j As Integer = 0 To upperBoundDim1 Step 1
                For i As Integer = 0 To upperBoundDim0 Step 1
                    result.AddRange(Serialize(value(i, j, k)))
                Next
            Next
        Next
        Return result.ToArray
    End Function
    ''' <summary>Serialisiert eine Farbe.</summary>
    ''' <param name="value"></param>
    ''' <returns>Bytefolge.</returns>
    Public Overloads Shared Function Serialize(ByVal value As Drawing.Color) As Byte()
        ' The color is stored as its 32-bit ARGB value, 4 bytes.
        Return Serialize(Of Integer)(value.ToArgb)
    End Function
    ''' <summary>Serialisiert einen 1D-Wert.</summary>
    ''' <param name="value"></param>
    ''' <returns>Bytefolge.</returns>
    Public Overloads Shared Function Serialize(ByVal value As Boolean) As Byte()
        Dim result(SizeOf(value) - 1) As Byte
        Dim temp As Int16
        ' True is stored as the Int16 -1, which is the numeric value of True in Visual Basic, so
        ' both bytes are 255. False is stored as 0.
        If value Then
            temp = -1
        Else
            temp = 0
        End If
        Buffer.BlockCopy(New Int16() {temp}, 0, result, 0, result.Length)
        Return result
    End Function
    ''' <summary>Serialisiert ein 1D-Array.</summary>
    ''' <param name="value"></param>
    ''' <returns>Bytefolge.</returns>
    Public Overloads Shared Function Serialize(ByVal value() As Boolean) As Byte()
        If value Is Nothing Then Throw New ArgumentNullException("value")
        Dim upperBoundDim0 As Integer = value.GetUpperBound(0)
        Dim size As Integer = SizeOf(GetType(Boolean))
        ' An empty array gives result(-1), a zero-length byte array. Each element occupies 2 bytes
        ' at offset i * 2.
        Dim result(value.Length * size - 1) As Byte
        For i As Integer = 0 To upperBoundDim0 Step 1
            Buffer.BlockCopy(Serialize(value(i)), 0, result, i * size, size)
        Next
        Return result
    End Function
    ''' <summary>Serialisiert eine 1D-Wert eines Werttypes.</summary>
    ''' <typeparam name="T"></typeparam>
    ''' <param name="value"></param>
    ''' <returns>Bytefolge.</returns>
    Public Overloads Shared Function Serialize(Of T As Structure)(ByVal value As T) As Byte()
        Dim result(SizeOf(value) - 1) As Byte
        ' Buffer.BlockCopy only accepts arrays of primitive types, so T must be a primitive; other
        ' structures cause an ArgumentException. The bytes are copied as they lie in memory, so
        ' multi-byte values come out in the machine's byte order.
        Buffer.BlockCopy(New T() {value}, 0, result, 0, result.Length)
        Return result
    End Function
    ''' <summary>Serialisiert ein 1D-Array von Werttypen.</summary>
    ''' <typeparam name="T"></typeparam>
    ''' <param name="value"></param>
    ''' <returns>Bytefolge.</returns>
    Public Overloads Shared Function Serialize(Of T As Structure)(ByVal value() As T) As Byte()
        If value Is Nothing Then Throw New ArgumentNullException("value")
        Dim upperBoundDim0 As Integer = value.GetUpperBound(0)
        Dim size As Integer = SizeOf(GetType(T))
        ' For an empty array this is a zero-length result. Element i starts at byte i * size.
        Dim result(value.Length * size - 1) As Byte
        For i As Integer = 0 To upperBoundDim0 Step 1
            Buffer.BlockCopy(New T() {value(i)}, 0, result, i * size, size)
        Next
        Return result
    End Function
    ''' <summary>Serialisiert ein 2D-Array.</summary>
    ''' <typeparam name="T"></typeparam>
    ''' <param name="value"></param>
    ''' <returns>Bytefolge.</returns>
    Public Overloads Shared Function Serialize(Of T As Structure)(ByVal value(,) As T) As Byte()
        If value Is Nothing Then Throw New ArgumentNullException("value")
        ' This presizes the list to the exact output length of element count * element size.
        Dim length As Integer = value.Length * SizeOf(GetType(T))
        Dim upperBoundDim0 As Integer = value.GetUpperBound(0)
        Dim upperBoundDim1 As Integer = value.GetUpperBound(1)
        Dim result As New List(Of Byte)(length)
        For j As Integer = 0 To upperBoundDim1 Step 1
            For i As Integer = 0 To upperBoundDim0 Step 1
                result.AddRange(Serialize(Of T)(value(i, j)))
            Next
        Next
        Return result.ToArray
    End Function
    ''' <summary>Serialisiert ein 3D-Array.</summary>
    ''' <typeparam name="T"></typeparam>
    ''' <param name="value"></param>
    ''' <returns>Bytefolge.</returns>
    Public Overloads Shared Function Serialize(Of T As Structure)(ByVal value(,,) As T) As Byte()
        If value Is Nothing Then Throw New ArgumentNullException("value")
        Dim length As Integer = value.Length * SizeOf(GetType(T))
        Dim upperBoundDim0 As Integer = value.GetUpperBound(0)
        Dim upperBoundDim1 As Integer = value.GetUpperBound(1)
        Dim upperBoundDim2 As Integer = value.GetUpperBound(2)
        Dim result As New List(Of Byte)(length)
        For k As Integer = 0 To upperBoundDim2 Step 1
            For j As Integer = 0 To upperBoundDim1 Step 1
                For i As Integer = 0 To upperBoundDim0 Step 1
                    result.AddRange(Serialize(Of T)(value(i, j, k)))
                Next
            Next
        Next
        Return result.ToArray
    End Function
    ''' <summary>Ermittelt die Größe des Typs.</summary>
    ''' <param name="type">Der ausgewertete Typ.</param>
    ''' <returns>Die Größe des Typs.</returns>
    Public Overloads Shared Function SizeOf(ByVal type As Type) As Integer
        Dim result As Integer = -1
        ' Boolean and Char are listed explicitly because Marshal.SizeOf reports their unmanaged
        ' sizes (4 and 1). This format writes both as 2 bytes: Boolean as an Int16 and Char as a
        ' UTF-16 code unit. Other types fall through to Marshal.SizeOf.
        If type Is GetType(Boolean) Then
            result = 2
        ElseIf type Is GetType(Char) Then
            result = 2
        ElseIf type Is GetType(Byte) Then
            result = 1
        ElseIf type Is GetType(Int16) Then
            result = 2
        ElseIf type Is GetType(Int32) Then
            result = 4
        ElseIf type Is GetType(Single) Then
            result = 4
        ElseIf type Is GetType(Double) Then
            result = 8
        Else
            result = Runtime.InteropServices.Marshal.SizeOf(type)
        End If
        Return result
    End Function
    ''' <summary>Ermittelt die Größe des Werttyps.</summary>
    ''' <typeparam name="T">Typ des Parameters value.</typeparam>
    ''' <param name="value">Der ausgewertete Werttyp.</param>
    ''' <returns>Die Größe des Werttyps.</returns>
    Public Overloads Shared Function SizeOf(Of T As Structure)(ByVal value As T) As Integer
        Dim result As Integer = -1
        ' This mirrors SizeOf(Type) for the primitive types, so the per-value and per-type sizes
        ' agree for them. Color is 4 because it is written through ToArgb as one Integer.
        If TypeOf value Is Boolean Then
            result = 2
        ElseIf TypeOf value Is Char Then
            result = 2
        ElseIf TypeOf value Is Byte Then
            result = 1
        ElseIf TypeOf value Is Int16 Then
            result = 2
        ElseIf TypeOf value Is Int32 Then
            result = 4
        ElseIf TypeOf value Is Single Then
            result = 4
        ElseIf TypeOf value Is Double Then
            result = 8
        ElseIf TypeOf value Is Drawing.Color Then
            result = 4
        Else
            result = Len(CObj(value))
        End If
        Return result
    End Function
    ''' <summary>Ermittelt die Größe des 1D-Arrays.</summary>
    ''' <typeparam name="T">Typ des Parameters value.</typeparam>
    ''' <param name="value">Das ausgewertete Array.</param>
    ''' <returns>Die Größe des Arrays.</returns>
    Public Overloads Shared Function SizeOf(Of T As Structure)(ByVal value() As T) As Integer
        If value Is Nothing Then Throw New ArgumentNullException("value")
        Dim len As Integer = value.Length
        Dim size As Integer = 0
        ' An empty array yields 0 without touching an element. Otherwise every element is taken to
        ' have the size of the first. For example, Integer(9) has 10 elements * 4 = 40 bytes.
        If len > 0 Then size = SizeOf(value(0))
        Return len * size
    End Function
    ''' <summary>Ermittelt die Gesamtgröße des 2D-Arrays.</summary>
    ''' <typeparam name="T">Typ des Parameters value.</typeparam>
    ''' <param name="value">Das ausgewertete Array.</param>
    ''' <returns>Die Größe des Arrays.</returns>
    Public Overloads Shared Function SizeOf(Of T As Structure)(ByVal value(,) As T) As Integer
        If value Is Nothing Then Throw New ArgumentNullException("value")
        Dim len As Integer = value.Length
        Dim size As Integer = 0
        If len > 0 Then size = SizeOf(value(0, 0))
        Return len * size
    End Function
    ''' <summary>Ermittelt die Gesamtgröße des 3D-Arrays.</summary>
    ''' <typeparam name="T">Typ des Parameters value.</typeparam>
    ''' <param name="value">Das ausgewertete Array.</param>
    ''' <returns>Die Größe des Arrays.</returns>
    Public Overloads Shared Function SizeOf(Of T As Structure)(ByVal value(,,) As T) As Integer
        If value Is Nothing Then Throw New ArgumentNullException("value")
        Dim len As Integer = value.Length
        Dim size As Integer = 0
        If len > 0 Then size = SizeOf(value(0, 0, 0))
        Return len * size
    End Function
    ''' <summary>Ermittelt die Gesamtgröße des 1D-Arrays.</summary>
    ''' <param name="value">Das ausgewertete Array.</param>
    ''' <returns>Die Größe des Arrays.</returns>
    Public Overloads Shared Function SizeOf(ByVal value() As ITransformable) As Integer
        If value Is Nothing Then Throw New ArgumentNullException("value")
        Dim size As Integer = 0
        ' A null element stops the sum with ArgumentNullException, so the size is never computed
        ' from a partial array.
        For Each item As ITransformable In value
            If item Is Nothing Then
                Throw New ArgumentNullException("item")
            Else
                size += item.SizeOf
            End If
        Next
        Return size
    End Function
    ''' <summary>Ermittelt die Gesamtgröße des 2D-Arrays.</summary>
    ''' <param name="value">Das ausgewertete Array.</param>
    ''' <returns>Die Größe des Arrays.</returns>
    Public Overloads Shared Function SizeOf(ByVal value(,) As ITransformable) As Integer
        If value Is Nothing Then Throw New ArgumentNullException("value")
        Dim upperBoundDim0 As Integer = value.GetUpperBound(0)
        Dim upperBoundDim1 As Integer = value.GetUpperBound(1)
        Dim size As Integer = 0
        For i As Integer = 0 To upperBoundDim0 Step 1
            For j As Integer = 0 To upperBoundDim1 Step 1
                size = size + SizeOf(value(i, j))
            Next
        Next
        Return size
    End Function
    ''' <summary>Ermittelt die Gesamtgröße des 3D-Arrays.</summary>
    ''' <param name="value">Das ausgewertete Array.</param>
    ''' <returns>Die Größe des Arrays.</returns>
    Public Overloads Shared Function SizeOf(ByVal value(,,) As ITransformable) As Integer
        If value Is Nothing Then Throw New ArgumentNullException("value")
        Dim upperBoundDim0 As Integer = value.GetUpperBound(0)
        Dim upperBoundDim1 As Integer = value.GetUpperBound(1)
        Dim upperBoundDim2 As Integer = value.GetUpperBound(2)
        Dim size As Integer = 0
        For i As Integer = 0 To upperBoundDim0 Step 1
            For j As Integer = 0 To upperBoundDim1 Step 1
                For k As Integer = 0 To upperBoundDim2 Step 1
                    size = size + SizeOf(value(i, j, k))
                Next
            Next
        Next
        Return size
    End Function
    ''' <summary>Ermittelt die Gesamtgröße des 1D-Arrays.</summary>
    ''' <param name="value">Das ausgewertete Array.</param>
    ''' <returns>Die Größe des Arrays.</returns>
    Public Overloads Shared Function SizeOf(ByVal value As ITransformable) As Integer
        If value Is Nothing Then Throw New ArgumentNullException("value")
        Return value.SizeOf
    End Function
    ''' <summary>Ermittelt die Gesamtgröße eines FixedStrings.</summary>
    ''' <param name="value">Ein FixedString.</param>
    ''' <returns>Die Gesamtgröße des FixedStrings.</returns>
    Public Overloads Shared Function SizeOf(ByVal value As Text.FixedString) As Integer
        If value Is Nothing Then Throw New ArgumentNullException("value")
        ' This is two bytes per character. For example, a 12-character FixedString is 24 bytes.
        Return value.Length * 2
    End Function
    ''' <summary>Ermittelt die Gesamtgröße der FixedStringCollection.</summary>
    ''' <param name="value">Eine FixedStringCollection.</param>
    ''' <returns>Die Gesamtgröße der FixedStringCollection.</returns>
    Public Overloads Shared Function SizeOf(ByVal value As Text.FixedStringCollection) As Integer
        If value Is Nothing Then Throw New ArgumentNullException("value")
        ' All strings share ElementLength. For example, 5 strings of length 8 give 5 * 8 * 2 = 80
        ' bytes.
        Return value.Count * value.ElementLength * 2
    End Function
    ''' <summary>Ermittelt die Gesamtgröße der FixedStringArray2D.</summary>
    ''' <param name="value">Eine FixedStringArray2D.</param>
    ''' <returns>Die Gesamtgröße der FixedStringArray2D.</returns>
    Public Overloads Shared Function SizeOf(ByVal value As Text.FixedStringArray2D) As Integer
        If value Is Nothing Then Throw New ArgumentNullException("value")
        ' Length is the number of cells, each holding ElementLength characters at 2 bytes each.
        Return value.Length * value.ElementLength * 2
    End Function
    ''' <summary>Deserialisiert einen FixedString.</summary>
    ''' <param name="value">Bytefolge.</param>
    ''' <param name="result">Ein FixedString.</param>
    Public Overloads Shared Sub Deserialize(ByVal value() As Byte, ByRef result As Text.FixedString)
        If value Is Nothing Then Throw New ArgumentNullException("value")
        If result Is Nothing Then Throw New ArgumentNullException("result")
        ' The existing FixedString's Length decides how many characters are read. A 10-character
        ' string consumes 20 bytes, and value must not be longer than that.
        Dim chars(result.Length - 1) As Char
        Deserialize(Of Char)(value, chars)
        ' result is replaced by a new FixedString, so the caller's variable refers to a different
        ' object afterwards.
        result = New Text.FixedString(chars.Length, chars)
    End Sub
    ''' <summary>Deserialisiert einen 1D-Wert.</summary>
    ''' <param name="value">Bytefolge.</param>
    ''' <param name="result">Der deserialisierte 1D-Wert.</param>
    Public Overloads Shared Sub Deserialize(ByVal value() As Byte, ByVal result As ITransformable)
        If value Is Nothing Then Throw New ArgumentNullException("value")
        If result Is Nothing Then Throw New ArgumentNullException("result")
        result.Deserialize(value)
    End Sub
    ''' <summary>Deserialisiert einen FixedString.</summary>
    ''' <param name="value">Serialisierte Daten.</param>
    ''' <param name="result">Ein FixedString.</param>
    Public Overloads Shared Sub Deserialize(ByVal value As Framework.IO.ArchiveStream, ByRef result As Text.FixedString)
        If value Is Nothing Then Throw New ArgumentNullException("value")
        If result Is Nothing Then Throw New ArgumentNullException("result")
        ' Exactly Length * 2 bytes are taken from the stream, the size Serialize wrote for this
        ' string.
        Deserialize(value.ReadBytes(SizeOf(result)), result)
    End Sub
    ''' <summary>Deserialisiert eine FixedStringCollection.</summary>
    ''' <param name="value">Serialisierte Daten.</param>
    ''' <param name="result">Eine FixedStringCollection.</param>
    Public Overloads Shared Sub Deserialize(ByVal value As Framework.IO.ArchiveStream, ByVal result As Text.FixedStringCollection)
        If value Is Nothing Then Throw New ArgumentNullException("value")
        If result Is Nothing Then Throw New ArgumentNullException("result")
        ' The strings are read in index order, each consuming its own Length * 2 bytes. This
        ' mirrors Serialize for FixedStringCollection.
        For i As Integer = 0 To result.Count - 1
            Deserialize(value.ReadBytes(SizeOf(result(i))), result(i))
        Next
    End Sub
    ''' <summary>Deserialisiert eine FixedStringArray2D.</summary>
    ''' <param name="value">Serialisierte Daten.</param>
    ''' <param name="result">Ein FixedStringArray2D.</param>
    Public Overloads Shared Sub Deserialize(ByVal value As Framework.IO.ArchiveStream, ByVal result As Text.FixedStringArray2D)
        If value Is Nothing Then Throw New ArgumentNullException("value")
        If result Is Nothing Then Throw New ArgumentNullException("result")
        ' The loop order must match Serialize for FixedStringArray2D, with the first dimension
        ' innermost. Otherwise strings land in the wrong cells.
        For sDimension As Integer = 0 To result.SecondDimension.UpperBound
            For tDimension As Integer = 0 To result.FirstDimension.UpperBound
                Deserialize(value.ReadBytes(SizeOf(result(tDimension, sDimension))), result(tDimension, sDimension))
            Next
        Next
    End Sub
    ''' <summary>Deserialisiert einen 1D-Wert.</summary>
    ''' <param name="value">Serialisierte Daten.</param>
    ''' <param name="result">Ein 1D-Wert.</param>
    Public Overloads Shared Sub Deserialize(ByVal value As Framework.IO.ArchiveStream, ByVal result As ITransformable)
        If value Is Nothing Then Throw New ArgumentNullException("value")
        If result Is Nothing Then Throw New ArgumentNullException("result")
        ' Exactly the number of bytes the object reports through SizeOf is read, so that value
        ' must match what its Serialize produced.
        result.Deserialize(value.ReadBytes(result.SizeOf))
    End Sub
    ''' <summary>deserialisiert ein 1D-Array.</summary>
    ''' <param name="value">Serialisierte Daten.</param>
    ''' <param name="result">Ein 1D-Array aus Referenztypen.</param>
    Public Overloads Shared Sub Deserialize(ByVal value() As Byte, ByVal result() As ITransformable)
        If value Is Nothing Then Throw New ArgumentNullException("value")
        If result Is Nothing Then Throw New ArgumentNullException("result")
        ' The byte array is wrapped in an ArchiveStream so the stream-based overload can read the
        ' elements one after another.
        Deserialize(New Framework.IO.ArchiveStream(value), result)
    End Sub
    ''' <summary>deserialisiert ein 1D-Array.</summary>
    ''' <param name="value"></param>
    ''' <param name="result">Ein 1D-Array aus Referenztypen.</param>
    Public Overloads Shared Sub Deserialize(ByVal value As Framework.IO.ArchiveStream, ByVal result() As ITransformable)
        If value Is Nothing Then Throw New ArgumentNullException("value")
        If result Is Nothing Then Throw New ArgumentNullException("result")
        Dim size As Integer = 0
        Try
            For Each obj As ITransformable In result
                If obj Is Nothing Then
                    Throw New ArgumentNullException("item")
                Else
                    ' Each element reports its own size, so elements of different sizes are read
                    ' correctly as long as they follow the order written by Serialize.
                    size = obj.SizeOf
                    obj.Deserialize(value.ReadBytes(size))
                End If
            Next
        Catch
            value.Flush()
            value.Close()
            Throw
        End Try
    End Sub
    ''' <summary>Deserialisiert ein 2D-Array.</summary>
    ''' <param name="value">Serialisierte Daten.</param>
    ''' <param name="result">Ein 2D-Array aus Referenztypen.</param>
    Public Overloads Shared Sub Deserialize(ByVal value As Framework.IO.ArchiveStream, ByVal result(,) As ITransformable)
        If value Is Nothing Then Throw New ArgumentNullException("value")
        If result Is Nothing Then Throw New ArgumentNullException("result")
        Try
            Dim upperBoundDim0 As Integer = result.GetUpperBound(0)
            Dim upperBoundDim1 As Integer = result.GetUpperBound(1)
            ' One element size, taken from result(0, 0), is used for every cell. All elements must
            ' therefore report the same SizeOf, or the stream position drifts from the element
            ' boundaries.
            Dim size As Integer = 0
            If result.Length > 0 Then size = SizeOf(result(0, 0))
            For j As Integer = 0 To upperBoundDim1 Step 1
                For i As Integer = 0 To upperBoundDim0 Step 1
                    result(i, j).Deserialize(value.ReadBytes(size))
                Next
            Next
        Catch
            value.Flush()
            value.Close()
            Throw
        End Try
    End Sub
    ''' <summary>Deserialisiert ein 3D-Array.</summary>
    ''' <param name="value">Serialisierte Daten.</param>
    ''' <param name="result">Ein 3D-Array aus Referenztypen.</param>
    Public Overloads Shared Sub Deserialize(ByVal value As Framework.IO.ArchiveStream, ByVal result(,,) As ITransformable)
        If value Is Nothing Then Throw New ArgumentNullException("value")
        If result Is Nothing Then Throw New ArgumentNullException("result")
        Try
            Dim upperBoundDim0 As Integer = result.GetUpperBound(0)
            Dim upperBoundDim1 As Integer = result.GetUpperBound(1)
            Dim upperBoundDim2 As Integer = result.GetUpperBound(2)
            ' As in the 2D case, the size of result(0, 0, 0) is applied to every element, so all
            ' elements must share one size.
            Dim size As Integer = 0
            If result.Length > 0 Then size = SizeOf(result(0, 0, 0))
            For k As Integer = 0 To upperBoundDim2 Step 1
                For j As Integer = 0 To upperBoundDim1 Step 1
                    For i As Integer = 0 To upperBoundDim0 Step 1
                        result(i, j, k).Deserialize(value.ReadBytes(size))
                    Next
                Next
            Next
        Catch
            value.Flush()
            value.Close()
            Throw
        End Try
    End Sub
    ''' <summary>Deserialisiert einen 1D-Wert.</summary>
    ''' <param name="value">Bytefolge.</param>
    ''' <param name="result">Der deserialisierte 1D-Wert.</param>
    Public Overloads Shared Sub Deserialize(ByVal value() As Byte, ByRef result As Boolean)
        If value Is Nothing Then Throw New ArgumentNullException("value")
        Dim temp(0) As Int16
        Buffer.BlockCopy(value, 0, temp, 0, SizeOf(GetType(Boolean)))
        ' Only the exact Int16 pattern -1 reads back as True. Any other value, including 1, reads
        ' as False. Writers of this format must use -1 for True.
        If temp(0) = -1 Then
            result = True
        Else
            result = False
        End If
    End Sub
    ''' <summary>Deserialisiert eine Farbe.</summary>
    ''' <param name="value">Bytefolge.</param>
    ''' <param name="result">Die deserialisierte Farbe.</param>
    Public Overloads Shared Sub Deserialize(ByVal value() As Byte, ByRef result As Drawing.Color)
        If value Is Nothing Then Throw New ArgumentNullException("value")
        Dim argb As Integer = 0
        Deserialize(Of Integer)(value, argb)
        ' FromArgb restores the ARGB components. The result is a plain ARGB color, not a named or
        ' system color.
        result = Drawing.Color.FromArgb(argb)
    End Sub
    ''' <summary>Deserialisiert einen 1D-Wert eines Werttypes.</summary>
    ''' <typeparam name="T">Der Typ des Werttypes.</typeparam>
    ''' <param name="value">Bytefolge.</param>
    ''' <param name="result">Der deserialisierte 1D-Wert.</param>
    Public Overloads Shared Sub Deserialize(Of T As Structure)(ByVal value() As Byte, ByRef result As T)
        If value Is Nothing Then Throw New ArgumentNullException("value")
        Dim temp(0) As T
        ' All of value is copied into a single T. value must not be longer than the size of T, or
        ' BlockCopy throws. If it is shorter, the remaining bytes of T stay zero.
        Buffer.BlockCopy(value, 0, temp, 0, value.Length)
        result = temp(0)
    End Sub
    ''' <summary>Deserialisiert ein 1D-Array von Datentypen.</summary>
    ''' <param name="value">Bytefolge.</param>
    ''' <param name="result">Das deserialisierte 1D-Array von Datentypen.</param>
    Public Overloads Shared Sub Deserialize(ByVal value() As Byte, ByVal result() As Boolean)
        If value Is Nothing Then Throw New ArgumentNullException("value")
        If result Is Nothing Then Throw New ArgumentNullException("result")
        ' Each element uses a fixed 2-byte window, so value must hold at least result.Length * 2
        ' bytes.
        Dim size As Integer = SizeOf(GetType(Boolean))
        Dim temp(size - 1) As Byte
        For i As Integer = 0 To result.Length - 1
            Buffer.BlockCopy(value, i * size, temp, 0, size)
            Deserialize(temp, result(i))
        Next
    End Sub

    ''' <summary>Deserialisiert ein 1D-Array von Werttypen.</summary>
    ''' <typeparam name="T">Der Typ der zu deserialisierenden Datentypen.</typeparam>
    ''' <param name="value">Bytefolge.</param>
    ''' <param name="result">Das deserialisierte 1D-Array von Datentypen.</param>
    Public Overloads Shared Sub Deserialize(Of T As Structure)(ByVal value() As Byte, ByVal result() As T)
        If value Is Nothing Then Throw New ArgumentNullException("value")
        If result Is Nothing Then Throw New ArgumentNullException("result")
        ' The bytes are copied raw into result. result must have room for value.Length bytes, and
        ' elements beyond the copied bytes keep their previous contents.
        Buffer.BlockCopy(value, 0, result, 0, value.Length)
    End Sub

    ''' <summary>Pre-Deserialisiert ein 2D-Array.</summary>
    ''' <typeparam name="T">Der Typ des 1D-Arrays.</typeparam>
    ''' <param name="value">Bytefolge.</param>
    ''' <param name="result">Das vordeserialisierte 2D-Array.</param>
    Private Overloads Shared Sub PreDeserialize(Of T As Structure)(ByVal value() As Byte, ByVal result(,) As T)
        If value Is Nothing Then Throw New ArgumentNullException("value")
        If result Is Nothing Then Throw New ArgumentNullException("result")
        Dim firstDim As Integer = result.GetLength(0)
        Dim secondDim As Integer = result.GetLength(1)
        ' The byte count must match the array exactly, with no slack. For example, a 3 x 4 Integer
        ' array needs 3 * 4 * 4 = 48 bytes; 47 or 49 bytes throw ArgumentOutOfRangeException.
        If (firstDim * secondDim * SizeOf(GetType(T))) <> value.Length Then Throw New ArgumentOutOfRangeException("result", "resultLength <> value.Length")
    End Sub
    ''' <summary>Deserialisiert ein 2D-Array.</summary>
    ''' <typeparam name="T">Der Typ des Arrays.</typeparam>
    ''' <param name="value">Bytefolge.</param>
    ''' <param name="result">Das deserialisierte 2D-Array.</param>
    Public Overloads Shared Sub Deserialize(Of T As Structure)(ByVal value() As Byte, ByVal result(,) As T)
        PreDeserialize(Of T)(value, result)
        Dim size As Integer = SizeOf(GetType(T))
        Dim upperBoundDim0 As Integer = result.GetUpperBound(0)
        Dim upperBoundDim1 As Integer = result.GetUpperBound(1)
        Dim index As Integer = 0
        Dim temp(0) As T
        ' index advances by one element size per cell, and the first index varies fastest. This
        ' reproduces the order written by Serialize(Of T) for 2D arrays.
        For j As Integer = 0 To upperBoundDim1 Step 1
            For i As Integer = 0 To upperBoundDim0 Step 1
                Buffer.BlockCopy(value, index, temp, 0, size)
                result(i, j) = temp(0)
                index += size
            Next
        Next
    End Sub
    ''' <summary>Pre-Deserialisiert ein 3D-Array.</summary>
    ''' <typeparam name="T">Der Typ des 1D-Arrays.</typeparam>
    ''' <param name="value">Bytefolge.</param>
    ''' <param name="result">Das vordeserialisierte 3D-Array.</param>
    Private Overloads Shared Sub PreDeserialize(Of T As Structure)(ByVal value() As Byte, ByVal result(,,) As T)
        If value Is Nothing Then Throw New ArgumentNullException("value")
        If result Is Nothing Then Throw New ArgumentNullException("result")
        Dim firstDim As Integer = result.GetLength(0)
        Dim secondDim As Integer = result.GetLength(1)
        Dim thirdDim As Integer = result.GetLength(2)
        ' This is the same exact-length rule for three dimensions. For example, a 2 x 3 x 4 Int16
        ' array needs 2 * 3 * 4 * 2 = 48 bytes.
        If (firstDim * secondDim * thirdDim * SizeOf(GetType(T))) <> value.Length Then Throw New ArgumentOutOfRangeException("result", "resultLength <> value.Length")
    End Sub
    ''' <summary>Deserialisiert ein 3D-Array.</summary>
    ''' <typeparam name="T">Der Typ des Arrays.</typeparam>
    ''' <param name="value">Bytefolge.</param>
    ''' <param name="result">Das deserialisierte 3D-Array.</param>
    Public Overloads Shared Sub Deserialize(Of T As Structure)(ByVal value() As Byte, ByVal result(,,) As T)
        PreDeserialize(Of T)(value, result)
        Dim size As Integer = SizeOf(GetType(T))
        Dim upperBoundDim0 As Integer = result.GetUpperBound(0)
        Dim upperBoundDim1 As Integer = result.GetUpperBound(1)
        Dim upperBoundDim2 As Integer = result.GetUpperBound(2)
        Dim index As Integer = 0
        Dim temp(0) As T
        ' index advances by one element size per cell in the same first-index-fastest order used
        ' by Serialize(Of T) for 3D arrays.
        For k As Integer = 0 To upperBoundDim2 Step 1
            For j As Integer = 0 To upperBoundDim1 Step 1
                For i As Integer = 0 To upperBoundDim0 Step 1
                    Buffer.BlockCopy(value, index, temp, 0, size)
                    result(i, j, k) = temp(0)
                    index += size
                Next
            Next
        Next
    End Sub
    ''' <summary>Deserialisiert einen 1D-Wert.</summary>
    ''' <param name="value">Serialisierte Daten.</param>
    ''' <param name="result">Der deserialisierte 1D-Wert.</param>
    Public Overloads Shared Sub Deserialize(ByVal value As Framework.IO.ArchiveStream, ByRef result As Boolean)
        If value Is Nothing Then Throw New ArgumentNullException("value")
        ' This reads the 2 bytes of one serialized Boolean.
        Deserialize(value.ReadBytes(SizeOf(result)), result)
    End Sub
    ''' <summary>Deserialisiert einen 1D-Wert einer Farbe.</summary>
    ''' <param name="value">Serialisierte Daten.</param>
    ''' <param name="result">Die deserialisierte Farbe.</param>
    Public Overloads Shared Sub Deserialize(ByVal value As Framework.IO.ArchiveStream, ByRef result As Drawing.Color)
        If value Is Nothing Then Throw New ArgumentNullException("value")
        ' This reads the 4 bytes written by Serialize for Color.
        Deserialize(value.ReadBytes(SizeOf(result)), result)
    End Sub
    ''' <summary>Deserialisiert einen 1D-Wert eines Werttpys.</summary>
    ''' <typeparam name="T">Der Typ des zu deserialisierenden 1D-Werts.</typeparam>
    ''' <param name="value">Serialisierte Daten.</param>
    ''' <param name="result">Der deserialisierte 1D-Werttyp.</param>
    Public Overloads Shared Sub Deserialize(Of T As Structure)(ByVal value As Framework.IO.ArchiveStream, ByRef result As T)
        If value Is Nothing Then Throw New ArgumentNullException("value")
        ' The number of bytes read is the size of T according to SizeOf.
        Deserialize(Of T)(value.ReadBytes(SizeOf(result)), result)
    End Sub
    ''' <summary>Deserialisiert ein 1D-Array von Datentypen.</summary>
    ''' <param name="value">Serialisierte Daten.</param>
    ''' <param name="result">Das deserialisierte 1D-Array von Datentypen.</param>
    Public Overloads Shared Sub Deserialize(ByVal value As Framework.IO.ArchiveStream, ByVal result() As Boolean)
        If value Is Nothing Then Throw New ArgumentNullException("value")
        If result Is Nothing Then Throw New ArgumentNullException("result")
        Deserialize(value.ReadBytes(SizeOf(result)), result)
    End Sub
    ''' <summary>Deserialisiert ein 1D-Array von Werttypen.</summary>
    ''' <typeparam name="T">Der Typ der zu deserialisierenden Datentypen.</typeparam>
    ''' <param name="value">Serialisierte Daten.</param>
    ''' <param name="result">Das deserialisierte 1D-Array von Werttypen.</param>
    Public Overloads Shared Sub Deserialize(Of T As Structure)(ByVal value As Framework.IO.ArchiveStream, ByVal result() As T)
        If value Is Nothing Then Throw New ArgumentNullException("value")
        If result Is Nothing Then Throw New ArgumentNullException("result")
        ' This reads element count * element size bytes. An empty array reads nothing.
        Deserialize(Of T)(value.ReadBytes(SizeOf(result)), result)
    End Sub
    ''' <summary>Deserialisiert ein 2D-Array von Werttypen.</summary>
    ''' <typeparam name="T">Der Typ der zu deserialisierenden Werttypen.</typeparam>
    ''' <param name="value">Serialisierte Daten.</param>
    ''' <param name="result">Das deserialisierte 2D-Array von Werttypen.</param>
    Public Overloads Shared Sub Deserialize(Of T As Structure)(ByVal value As Framework.IO.ArchiveStream, ByVal result(,) As T)
        If value Is Nothing Then Throw New ArgumentNullException("value")
        If result Is Nothing Then Throw New ArgumentNullException("result")
        ' The read length is element count * element size, which is exactly the length the 2D byte
        ' overload requires.
        Deserialize(Of T)(value.ReadBytes(SizeOf(result)), result)
    End Sub
    ''' <summary>Deserialisiert ein 3D-Array von Werttypen.</summary>
    ''' <typeparam name="T">Der Typ der zu deserialisierenden Werttypen.</typeparam>
    ''' <param name="value">Serialisierte Daten.</param>
    ''' <param name="result">Das deserialisierte 3D-Array von Werttypen.</param>
    Public Overloads Shared Sub Deserialize(Of T As Structure)(ByVal value As Framework.IO.ArchiveStream, ByVal result(,,) As T)
        If value Is Nothing Then Throw New ArgumentNullException("value")
        If result Is Nothing Then Throw New ArgumentNullException("result")
        ' The read length is element count * element size, matching the exact-length check of the
        ' 3D byte overload.
        Deserialize(Of T)(value.ReadBytes(SizeOf(result)), result)
    End Sub
End Class
