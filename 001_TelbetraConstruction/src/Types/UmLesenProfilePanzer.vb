' Defines four ITransformable record types that share one pattern. UmLesenProfilePanzer,
' UmLesenProfileKasten and UmLesenProfileZumPanzer each hold a sSchluessel, an array of 30 nested
' records and 26 sFrei elements; their nested types are UmLesenPanzerProfil, UmLesenKastenProfil
' and UmLesenProfilPanzer, the last defined at the end of this file. In every type, SizeOf,
' Serialize and Deserialize visit the members in declaration order, with each nested array passed
' to Utility as one unit, and SizeOf's total sizes the stream that Serialize fills. Each default
' constructor initializes the arrays, and each byte-array constructor chains to it before
' deserializing.
Imports System.Runtime.InteropServices
Imports Telbetra.Framework
Imports Telbetra.Framework.IO
Imports Telbetra.Framework.Transformation.Helper
Imports Telbetra.Framework.Validation
Imports System.Diagnostics.CodeAnalysis

Namespace Types

    ''' <summary>
    ''' Represents a profile-panzer linkage
    ''' </summary>
    Public NotInheritable Class UmLesenProfilePanzer
        Implements ISimpleCloneable(Of UmLesenProfilePanzer), ITransformable

#Region "Member fields"

        ''' <summary>
        ''' Versions-info sub-object provides a
        ''' complete data set interpretation format version identifier 
        ''' </summary>
        ''' <version major="1" minor="63" revision="3600">
        ''' Initial Version
        ''' </version>
        Private Const s_Version As Integer = 1I

        ''' <summary>
        ''' Layout order is sSchluessel, then the 30 profile records, then sFrei; Deserialize,
        ''' Serialize and SizeOf must all follow it.
        ''' </summary>
        Private m_sSchluessel As New Byte24()
        ''' <summary>
        ''' Upper bound 29 gives 30 elements, and because UmLesenPanzerProfil is a class each starts
        ''' as Nothing until New() passes the array to Utility.Initialize.
        ''' </summary>
        Private m_tPanzerProfil As UmLesenPanzerProfil() = New UmLesenPanzerProfil(29) {}
        Private m_sFrei As Byte1() = New Byte1(25) {}

#End Region

#Region "Properties"

        ''' <summary>
        ''' Rejects Nothing and keeps the caller's Byte24 object itself, so it is shared rather than
        ''' copied.
        ''' </summary>
        Public Property sSchluessel As Byte24
            Get
                Return Me.m_sSchluessel
            End Get
            Set(value As Byte24)
                If (value Is Nothing) Then
                    Throw New ArgumentNullException("value")
                End If
                Me.m_sSchluessel = value
            End Set
        End Property

        ''' <summary>
        ''' The setter never replaces the array: it needs exactly 30 elements and copies their
        ''' references into the existing one, so the caller's UmLesenPanzerProfil objects become
        ''' this record's elements; a 29-element array throws ArgumentOutOfRangeException.
        ''' </summary>
        Public Property tPanzerProfil As UmLesenPanzerProfil()
            Get
                Return Me.m_tPanzerProfil
            End Get
            Set(value As UmLesenPanzerProfil())
                If (value Is Nothing) Then
                    Throw New ArgumentNullException("value")
                End If
                If (Me.m_tPanzerProfil.Length <> value.Length) Then
                    Throw New ArgumentOutOfRangeException("value")
                End If
                Array.Copy(value, Me.m_tPanzerProfil, value.Length)
            End Set
        End Property

        ''' <summary>
        ''' Upper bound 25 gives 26 elements; the getter exposes the array itself and the setter
        ''' copies into it only from an array of that same length.
        ''' </summary>
        Public Property sFrei As Byte1()
            Get
                Return Me.m_sFrei
            End Get
            Set(value As Byte1())
                If (value Is Nothing) Then
                    Throw New ArgumentNullException("value")
                End If
                If (Me.m_sFrei.Length <> value.Length) Then
                    Throw New ArgumentOutOfRangeException("value")
                End If
                Array.Copy(value, Me.m_sFrei, value.Length)
            End Set
        End Property

#End Region

#Region "Constructors"

        ''' <summary>
        ''' Both arrays are created empty by their field initializers; this passes each to
        ''' Utility.Initialize before any member reads them.
        ''' </summary>
        Public Sub New()
            ' Initialize arrays
            Utility.Initialize(Me.tPanzerProfil)
            Utility.Initialize(Me.sFrei)
        End Sub

        Public Sub New(ByVal transformation As Byte())
            ' Field initializers run before this body, so the arrays already exist at their fixed
            ' lengths; New() fills their elements before Deserialize reads into them.
            Me.New()
            Deserialize(transformation)
        End Sub

#End Region

#Region "ITransformable Implementation"

        ''' <summary>
        ''' Always 1; Serialize writes no version into the byte image.
        ''' </summary>
        Public ReadOnly Property Version As Integer Implements ITransformable.Version
            Get
                Return UmLesenProfilePanzer.s_Version
            End Get
        End Property

        Public Sub Deserialize(ByVal transformation() As Byte) Implements ITransformable.Deserialize

            ' The stream is flushed and closed in Finally whether or not a read throws, and any
            ' exception still reaches the caller.
            Dim stream As New ArchiveStream(transformation)
            Try
                Utility.Deserialize(stream, Me.sSchluessel)
                ' The whole 30-record array is read in one call between sSchluessel and sFrei,
                ' mirroring the single write in Serialize.
                Utility.Deserialize(stream, Me.tPanzerProfil)
                Utility.Deserialize(stream, Me.sFrei)
            Finally
                stream.Flush()
                stream.Close()
            End Try

        End Sub

#End Region

#Region "ISimpleCloneable Implementation"

        ''' <summary>
        ''' The tPanzerProfil records go through Utility.Clone into the destination array that
        ''' result's constructor already created and initialized, rather than through the setter,
        ''' which would only copy references into it.
        ''' </summary>
        Public Function Clone() As UmLesenProfilePanzer Implements ISimpleCloneable(Of UmLesenProfilePanzer).Clone

            Dim result As New UmLesenProfilePanzer()

            result.sSchluessel = Me.sSchluessel.Clone()
            Utility.Clone(Me.tPanzerProfil, result.tPanzerProfil)
            Array.Copy(Me.sFrei, result.sFrei, Me.sFrei.Length)

            Return result

        End Function

#End Region

        ''' <summary>
        ''' Each term matches one write in Serialize, including the whole tPanzerProfil array as one
        ''' term; Serialize creates its stream with this total.
        ''' </summary>
        Public Function SizeOf() As Integer Implements ITransformable.SizeOf

            Return 0I +
                Utility.SizeOf(Me.sSchluessel) +
                Utility.SizeOf(Me.tPanzerProfil) +
                Utility.SizeOf(Me.sFrei)

        End Function

        ''' <summary>
        ''' Writes sSchluessel, all 30 profile records and sFrei in the order Deserialize reads them
        ''' and returns the stream contents; the stream is closed in Finally even when a write
        ''' throws.
        ''' </summary>
        Public Function Serialize() As Byte() Implements ITransformable.Serialize

            Dim result As Byte() = Nothing

            Dim stream As New ArchiveStream(Me.SizeOf)
            Try
                stream.WriteBytes(Utility.Serialize(Me.sSchluessel))
                stream.WriteBytes(Utility.Serialize(Me.tPanzerProfil))
                stream.WriteBytes(Utility.Serialize(Me.sFrei))
                result = stream.ToArray()
            Finally
                stream.Flush()
                stream.Close()
            End Try

            Return result

        End Function

    End Class

    ''' <summary>
    ''' Represents a profile-toolbox linkage
    ''' </summary>
    Public NotInheritable Class UmLesenProfileKasten
        Implements ISimpleCloneable(Of UmLesenProfileKasten), ITransformable

#Region "Member fields"

        ''' <summary>
        ''' Versions-info sub-object provides a
        ''' complete data set interpretation format version identifier 
        ''' </summary>
        ''' <version major="1" minor="63" revision="3600">
        ''' Initial Version
        ''' </version>
        Private Const s_Version As Integer = 1I

        ''' <summary>
        ''' Same layout as UmLesenProfileKasten's sibling types: sSchluessel, 30 UmLesenKastenProfil
        ''' elements (upper bound 29), then 26 sFrei elements (upper bound 25).
        ''' </summary>
        Private m_sSchluessel As New Byte24()
        Private m_tKastenProfil As UmLesenKastenProfil() = New UmLesenKastenProfil(29) {}
        Private m_sFrei As Byte1() = New Byte1(25) {}

#End Region

#Region "Properties"

        Public Property sSchluessel As Byte24
            Get
                Return Me.m_sSchluessel
            End Get
            Set(value As Byte24)
                If (value Is Nothing) Then
                    Throw New ArgumentNullException("value")
                End If
                Me.m_sSchluessel = value
            End Set
        End Property

        ''' <summary>
        ''' Requires exactly 30 elements and copies them into the existing array, which keeps its
        ''' length and identity; any other length throws ArgumentOutOfRangeException.
        ''' </summary>
        Public Property tKastenProfil As UmLesenKastenProfil()
            Get
                Return Me.m_tKastenProfil
            End Get
            Set(value As UmLesenKastenProfil())
                If (value Is Nothing) Then
                    Throw New ArgumentNullException("value")
                End If
                If (Me.m_tKastenProfil.Length <> value.Length) Then
                    Throw New ArgumentOutOfRangeException("value")
                End If
                Array.Copy(value, Me.m_tKastenProfil, value.Length)
            End Set
        End Property

        Public Property sFrei As Byte1()
            Get
                Return Me.m_sFrei
            End Get
            Set(value As Byte1())
                If (value Is Nothing) Then
                    Throw New ArgumentNullException("value")
                End If
                If (Me.m_sFrei.Length <> value.Length) Then
                    Throw New ArgumentOutOfRangeException("value")
                End If
                Array.Copy(value, Me.m_sFrei, value.Length)
            End Set
        End Property

#End Region

#Region "Constructors"

        ''' <summary>
        ''' Both arrays are passed to Utility.Initialize here, before Deserialize, Clone or
        ''' Serialize touch their elements.
        ''' </summary>
        Public Sub New()
            ' Initialize arrays
            Utility.Initialize(Me.tKastenProfil)
            Utility.Initialize(Me.sFrei)
        End Sub

        ''' <summary>
        ''' Chaining to New() initializes tKastenProfil and sFrei before the bytes are read into
        ''' them.
        ''' </summary>
        Public Sub New(ByVal transformation As Byte())
            Me.New()
            Deserialize(transformation)
        End Sub

#End Region

#Region "ITransformable Implementation"

        ''' <summary>
        ''' Constant 1, not written into the byte image by Serialize.
        ''' </summary>
        Public ReadOnly Property Version As Integer Implements ITransformable.Version
            Get
                Return UmLesenProfileKasten.s_Version
            End Get
        End Property

        ''' <summary>
        ''' Reads sSchluessel, the 30-element tKastenProfil array as one unit, then sFrei, in the
        ''' same order Serialize writes them; the stream is closed in Finally.
        ''' </summary>
        Public Sub Deserialize(ByVal transformation() As Byte) Implements ITransformable.Deserialize

            Dim stream As New ArchiveStream(transformation)
            Try
                Utility.Deserialize(stream, Me.sSchluessel)
                Utility.Deserialize(stream, Me.tKastenProfil)
                Utility.Deserialize(stream, Me.sFrei)
            Finally
                stream.Flush()
                stream.Close()
            End Try

        End Sub

#End Region

#Region "ISimpleCloneable Implementation"

        ''' <summary>
        ''' Clones sSchluessel through its own Clone, fills result's existing tKastenProfil array
        ''' through Utility.Clone, and copies the 26 sFrei elements into result's own array.
        ''' </summary>
        Public Function Clone() As UmLesenProfileKasten Implements ISimpleCloneable(Of UmLesenProfileKasten).Clone

            Dim result As New UmLesenProfileKasten()

            result.sSchluessel = Me.sSchluessel.Clone()
            Utility.Clone(Me.tKastenProfil, result.tKastenProfil)
            Array.Copy(Me.sFrei, result.sFrei, Me.sFrei.Length)

            Return result

        End Function

#End Region

        ''' <summary>
        ''' Must cover exactly the three members Serialize writes, since Serialize sizes its stream
        ''' with this total.
        ''' </summary>
        Public Function SizeOf() As Integer Implements ITransformable.SizeOf

            Return 0I +
                Utility.SizeOf(Me.sSchluessel) +
                Utility.SizeOf(Me.tKastenProfil) +
                Utility.SizeOf(Me.sFrei)

        End Function

        ''' <summary>
        ''' Writes the three members in layout order and returns the stream contents; Flush and
        ''' Close run in Finally even if a write throws.
        ''' </summary>
        Public Function Serialize() As Byte() Implements ITransformable.Serialize

            Dim result As Byte() = Nothing

            Dim stream As New ArchiveStream(Me.SizeOf)
            Try
                stream.WriteBytes(Utility.Serialize(Me.sSchluessel))
                stream.WriteBytes(Utility.Serialize(Me.tKastenProfil))
                stream.WriteBytes(Utility.Serialize(Me.sFrei))
                result = stream.ToArray()
            Finally
                stream.Flush()
                stream.Close()
            End Try

            Return result

        End Function

    End Class

    ''' <summary>
    ''' Represents the profiles linked to a panzer
    ''' </summary>
    Public NotInheritable Class UmLesenProfileZumPanzer
        Implements ISimpleCloneable(Of UmLesenProfileZumPanzer), ITransformable

#Region "Member fields"

        ''' <summary>
        ''' Versions-info sub-object provides a
        ''' complete data set interpretation format version identifier 
        ''' </summary>
        Private Const s_Version As Integer = 1I

        ''' <summary>
        ''' Layout: sSchluessel, then 30 UmLesenProfilPanzer records (upper bound 29), then 26 sFrei
        ''' elements (upper bound 25).
        ''' </summary>
        Private m_sSchluessel As New Byte24()
        ''' <summary>
        ''' UmLesenProfilPanzer is a class, so all 30 elements start as Nothing until New() passes
        ''' the array to Utility.Initialize.
        ''' </summary>
        Private m_tProfile As UmLesenProfilPanzer() = New UmLesenProfilPanzer(29) {}
        Private m_sFrei As Byte1() = New Byte1(25) {}

#End Region

#Region "Properties"

        Public Property sSchluessel As Byte24
            Get
                Return Me.m_sSchluessel
            End Get
            Set(value As Byte24)
                If (value Is Nothing) Then
                    Throw New ArgumentNullException("value")
                End If
                Me.m_sSchluessel = value
            End Set
        End Property

        ''' <summary>
        ''' Copies the references from an array of exactly 30 records into the existing one, so the
        ''' caller's objects become shared elements; other lengths throw
        ''' ArgumentOutOfRangeException.
        ''' </summary>
        Public Property tProfile As UmLesenProfilPanzer()
            Get
                Return Me.m_tProfile
            End Get
            Set(value As UmLesenProfilPanzer())
                If (value Is Nothing) Then
                    Throw New ArgumentNullException("value")
                End If
                If (Me.m_tProfile.Length <> value.Length) Then
                    Throw New ArgumentOutOfRangeException("value")
                End If
                Array.Copy(value, Me.m_tProfile, value.Length)
            End Set
        End Property

        Public Property sFrei As Byte1()
            Get
                Return Me.m_sFrei
            End Get
            Set(value As Byte1())
                If (value Is Nothing) Then
                    Throw New ArgumentNullException("value")
                End If
                If (Me.m_sFrei.Length <> value.Length) Then
                    Throw New ArgumentOutOfRangeException("value")
                End If
                Array.Copy(value, Me.m_sFrei, value.Length)
            End Set
        End Property

#End Region

#Region "Constructors"

        ''' <summary>
        ''' Initializes both arrays before any read or write can reach their elements.
        ''' </summary>
        Public Sub New()
            ' Initialize arrays
            Utility.Initialize(Me.tProfile)
            Utility.Initialize(Me.sFrei)
        End Sub

        ''' <summary>
        ''' New() runs first so tProfile and sFrei are ready before Deserialize fills them.
        ''' </summary>
        Public Sub New(ByVal transformation As Byte())
            Me.New()
            Deserialize(transformation)
        End Sub

#End Region

#Region "ITransformable Implementation"

        ''' <summary>
        ''' Always 1; it travels only through this property, not through the serialized bytes.
        ''' </summary>
        Public ReadOnly Property Version As Integer Implements ITransformable.Version
            Get
                Return UmLesenProfileZumPanzer.s_Version
            End Get
        End Property

        ''' <summary>
        ''' Reads in the same order Serialize writes; the stream is flushed and closed in Finally
        ''' even when a read throws.
        ''' </summary>
        Public Sub Deserialize(ByVal transformation() As Byte) Implements ITransformable.Deserialize

            Dim stream As New ArchiveStream(transformation)
            Try
                Utility.Deserialize(stream, Me.sSchluessel)
                Utility.Deserialize(stream, Me.tProfile)
                Utility.Deserialize(stream, Me.sFrei)
            Finally
                stream.Flush()
                stream.Close()
            End Try

        End Sub

#End Region

#Region "ISimpleCloneable Implementation"

        ''' <summary>
        ''' tProfile is cloned by Utility.Clone into the array result's constructor prepared, and
        ''' sFrei is copied element by element into result's own 26-element array.
        ''' </summary>
        Public Function Clone() As UmLesenProfileZumPanzer Implements ISimpleCloneable(Of UmLesenProfileZumPanzer).Clone

            Dim result As New UmLesenProfileZumPanzer()

            result.sSchluessel = Me.sSchluessel.Clone()
            Utility.Clone(Me.tProfile, result.tProfile)
            Array.Copy(Me.sFrei, result.sFrei, Me.sFrei.Length)

            Return result

        End Function

#End Region

        ''' <summary>
        ''' Sums the same three members Serialize writes; the total sets Serialize's stream size.
        ''' </summary>
        Public Function SizeOf() As Integer Implements ITransformable.SizeOf

            Return 0I +
                Utility.SizeOf(Me.sSchluessel) +
                Utility.SizeOf(Me.tProfile) +
                Utility.SizeOf(Me.sFrei)

        End Function

        ''' <summary>
        ''' Returns the stream contents after writing sSchluessel, tProfile and sFrei in layout
        ''' order, and closes the stream in Finally.
        ''' </summary>
        Public Function Serialize() As Byte() Implements ITransformable.Serialize

            Dim result As Byte() = Nothing

            Dim stream As New ArchiveStream(Me.SizeOf)
            Try
                stream.WriteBytes(Utility.Serialize(Me.sSchluessel))
                stream.WriteBytes(Utility.Serialize(Me.tProfile))
                stream.WriteBytes(Utility.Serialize(Me.sFrei))
                result = stream.ToArray()
            Finally
                stream.Flush()
                stream.Close()
            End Try

            Return result

        End Function

    End Class

    ''' <summary>
    ''' Represents a profile element linkaged to a panzer construction
    ''' </summary>
    Public NotInheritable Class UmLesenProfilPanzer
        Implements ISimpleCloneable(Of UmLesenProfilPanzer), ITransformable

#Region "Member fields"

        ''' <summary>
        ''' Versions-info sub-object provides a
        ''' complete data set interpretation format version identifier 
        ''' </summary>
        ''' <version major="1" minor="63" revision="3600">
        ''' Initial Version
        ''' </version>
        Private Const s_Version As Integer = 1I

        ''' <summary>
        ''' Layout: sVerwendung, sProfArt, sKbez, then 57 sFrei elements (upper bound 56); unlike
        ''' UmLesenPanzerProfil it has no sFormel or sLaengenKorrektur.
        ''' </summary>
        Private m_sVerwendung As New Byte1()
        Private m_sProfArt As New Byte1()
        Private m_sKbez As New Byte11()
        Private m_sFrei As Byte1() = New Byte1(56) {}

#End Region

#Region "Properties"

        ''' <summary>
        ''' sVerwendung and sProfArt take any value, including Nothing, while sKbez rejects Nothing.
        ''' </summary>
        Public Property sVerwendung As Byte1
            Get
                Return Me.m_sVerwendung
            End Get
            Set(value As Byte1)
                Me.m_sVerwendung = value
            End Set
        End Property

        Public Property sProfArt As Byte1
            Get
                Return Me.m_sProfArt
            End Get
            Set(value As Byte1)
                Me.m_sProfArt = value
            End Set
        End Property

        Public Property sKbez As Byte11
            Get
                Return Me.m_sKbez
            End Get
            Set(value As Byte11)
                If (value Is Nothing) Then
                    Throw New ArgumentNullException("value")
                End If
                Me.m_sKbez = value
            End Set
        End Property

        ''' <summary>
        ''' The setter accepts only exactly 57 elements, e.g. 17 throws ArgumentOutOfRangeException,
        ''' and copies them into the array the getter exposes.
        ''' </summary>
        Public Property sFrei As Byte1()
            Get
                Return Me.m_sFrei
            End Get
            Set(value As Byte1())
                If (value Is Nothing) Then
                    Throw New ArgumentNullException("value")
                End If
                If (Me.m_sFrei.Length <> value.Length) Then
                    Throw New ArgumentOutOfRangeException("value")
                End If
                Array.Copy(value, Me.m_sFrei, value.Length)
            End Set
        End Property

#End Region

#Region "Constructors"

        ''' <summary>
        ''' Only sFrei is passed to Utility.Initialize; the other fields come from their
        ''' initializers.
        ''' </summary>
        Public Sub New()
            ' Initialize arrays
            Utility.Initialize(Me.sFrei)
        End Sub

        ''' <summary>
        ''' Runs New() before Deserialize so the 57 sFrei elements are initialized first.
        ''' </summary>
        Public Sub New(ByVal transformation As Byte())
            Me.New()
            Deserialize(transformation)
        End Sub

#End Region

#Region "ITransformable Implementation"

        ''' <summary>
        ''' Constant 1, not written into the serialized bytes.
        ''' </summary>
        Public ReadOnly Property Version As Integer Implements ITransformable.Version
            Get
                Return UmLesenProfilPanzer.s_Version
            End Get
        End Property

        Public Sub Deserialize(ByVal transformation() As Byte) Implements ITransformable.Deserialize
            ' Reads the four members in layout order, matching Serialize; Flush and Close run in
            ' Finally even when a read throws.
            Dim stream As New ArchiveStream(transformation)
            Try
                Utility.Deserialize(stream, Me.sVerwendung)
                Utility.Deserialize(stream, Me.sProfArt)
                Utility.Deserialize(stream, Me.sKbez)
                Utility.Deserialize(stream, Me.sFrei)
            Finally
                stream.Flush()
                stream.Close()
            End Try
        End Sub

#End Region

#Region "ISimpleCloneable Implementation"

        ''' <summary>
        ''' Assigns the two Byte1 fields directly, gives sKbez what its own Clone returns, and
        ''' copies sFrei into the new instance's 57-element array.
        ''' </summary>
        Public Function Clone() As UmLesenProfilPanzer Implements ISimpleCloneable(Of UmLesenProfilPanzer).Clone
            Dim result As New UmLesenProfilPanzer()
            result.sVerwendung = Me.sVerwendung
            result.sProfArt = Me.sProfArt
            result.sKbez = Me.sKbez.Clone()
            Array.Copy(Me.sFrei, result.sFrei, Me.sFrei.Length)
            Return result
        End Function

#End Region

        ''' <summary>
        ''' Sum over the same four members Serialize writes, used by Serialize to size its stream.
        ''' </summary>
        Public Function SizeOf() As Integer Implements ITransformable.SizeOf
            Return 0I + _
                Utility.SizeOf(Me.sVerwendung) + _
                Utility.SizeOf(Me.sProfArt) + _
                Utility.SizeOf(Me.sKbez) + _
                Utility.SizeOf(Me.sFrei)
        End Function

        ''' <summary>
        ''' Writes the members in the order Deserialize reads them and returns the stream contents;
        ''' the stream is closed in Finally even if a write throws.
        ''' </summary>
        Public Function Serialize() As Byte() Implements ITransformable.Serialize
            Dim result As Byte() = Nothing
            Dim stream As New ArchiveStream(Me.SizeOf)
            Try
                stream.WriteBytes(Utility.Serialize(Me.sVerwendung))
                stream.WriteBytes(Utility.Serialize(Me.sProfArt))
                stream.WriteBytes(Utility.Serialize(Me.sKbez))
                stream.WriteBytes(Utility.Serialize(Me.sFrei))
                result = stream.ToArray()
            Finally
                stream.Flush()
                stream.Close()
            End Try
            Return result
        End Function
    End Class
End Namespace
