' Defines value records for glass product data: four of them turn their fields into a flat byte
' array and back, and two exist only in memory. Each ITransformable class follows one pattern:
' SizeOf sums the size of every field, Serialize hands that sum to a new ArchiveStream and appends
' each field's bytes in declaration order, and Deserialize reads them back in exactly that order.
' Those three methods, Clone and the field list must therefore change together. Reference-type
' properties reject Nothing, and array setters copy into preallocated backing arrays instead of
' swapping them, so each array's length stays fixed. GlasProdukt aggregates nested records and
' arrays without a byte form, and GlasProduktFehler adds equality on error code and text.
Imports Telbetra.Framework.IO
Imports Telbetra.Construction.Text

Namespace Types

    ''' <summary>
    ''' Gesamtmkzähler
    ''' </summary>
    Public NotInheritable Class GesamtMkzaehler
        Implements ISimpleCloneable(Of GesamtMkzaehler), ITransformable

        ''' <summary>
        ''' Five Int16 fields. Serialize, Deserialize, SizeOf and Clone each list them in this same
        ''' order. A new field has to be added to all four at the same position, or stored bytes no
        ''' longer line up with the fields.
        ''' </summary>
        Public Property iGMkTeilW As Int16
        Public Property iGMkTeilS As Int16
        Public Property iGMkFalz As Int16
        Public Property iGMkEbene As Int16
        Public Property iEbTeil As Int16

        ''' <summary>
        ''' Reported only through Version. Serialize does not write it into the byte array, so the
        ''' bytes alone do not show which field layout produced them.
        ''' </summary>
        Private Const s_Version As Integer = 1

#Region "Constructors"

        Public Sub New()
        End Sub

        ''' <summary>
        ''' Rebuilds an instance from bytes made by Serialize of this same class. The constructor
        ''' adds no check of its own, so a buffer from another type or another field layout is read
        ''' field by field as if it matched.
        ''' </summary>
        Public Sub New(ByVal transformation As Byte())
            Deserialize(transformation)
        End Sub

#End Region

#Region "Implementation of 'ITransformable'"

        Public ReadOnly Property Version As Integer Implements ITransformable.Version
            Get
                Return s_Version
            End Get
        End Property

        ''' <summary>
        ''' Reads the fields back in the order Serialize wrote them, each call taking the next bytes
        ''' from the stream. If Utility.Deserialize takes its target ByRef, VB passes each property
        ''' through a temporary and writes it back through the setter after the call. If a read
        ''' fails, the exception still propagates after Finally closes the stream, and fields read
        ''' before the failure keep their new values.
        ''' </summary>
        Public Sub Deserialize(transformation As Byte()) Implements ITransformable.Deserialize
            Dim a As New ArchiveStream(transformation)
            Try
                Utility.Deserialize(a, iGMkTeilW)
                Utility.Deserialize(a, iGMkTeilS)
                Utility.Deserialize(a, iGMkFalz)
                Utility.Deserialize(a, iGMkEbene)
                Utility.Deserialize(a, iEbTeil)
            Finally
                a.Flush()
                a.Close()
            End Try
        End Sub

#End Region

#Region "Implementation of 'ISimpleCloneable'"

        ''' <summary>
        ''' All five members are value types, so plain assignment gives a copy that shares nothing
        ''' with this instance.
        ''' </summary>
        Public Function Clone() As GesamtMkzaehler Implements ISimpleCloneable(Of GesamtMkzaehler).Clone

            Dim gz As New GesamtMkzaehler

            gz.iGMkTeilW = iGMkTeilW
            gz.iGMkTeilS = iGMkTeilS
            gz.iGMkFalz = iGMkFalz
            gz.iGMkEbene = iGMkEbene
            gz.iEbTeil = iEbTeil

            Return gz
        End Function

        ''' <summary>
        ''' Sums the serialized size of each field in Serialize's order, and Serialize passes the
        ''' result to the ArchiveStream constructor. A field written in Serialize but not counted
        ''' here puts the two methods out of step.
        ''' </summary>
        Public Function SizeOf() As Integer Implements ITransformable.SizeOf
            Dim size As Integer = 0

            size += Utility.SizeOf(iGMkTeilW)
            size += Utility.SizeOf(iGMkTeilS)
            size += Utility.SizeOf(iGMkFalz)
            size += Utility.SizeOf(iGMkEbene)
            size += Utility.SizeOf(iEbTeil)

            Return size
        End Function

        ''' <summary>
        ''' Appends each field's bytes in declaration order and returns the stream contents. Flush
        ''' and Close run in Finally whether or not a write throws.
        ''' </summary>
        Public Function Serialize() As Byte() Implements ITransformable.Serialize
            Dim a As New ArchiveStream(SizeOf())
            Dim b As Byte() = Nothing

            Try
                a.WriteBytes(Utility.Serialize(iGMkTeilW))
                a.WriteBytes(Utility.Serialize(iGMkTeilS))
                a.WriteBytes(Utility.Serialize(iGMkFalz))
                a.WriteBytes(Utility.Serialize(iGMkEbene))
                a.WriteBytes(Utility.Serialize(iEbTeil))

                ' Taken inside Try, before Finally closes the stream. A failed write skips this
                ' line and propagates, so b is only returned after every field was written.
                b = a.ToArray()
            Finally
                a.Flush()
                a.Close()
            End Try

            Return b
        End Function

#End Region

    End Class

    ''' <summary>
    ''' Gewichtsberechnung
    ''' </summary>
    Public NotInheritable Class GewichtBedingungsZeile
        Implements ISimpleCloneable(Of GewichtBedingungsZeile), ITransformable

        ''' <summary>
        ''' One Single followed by three Int16 values. This order is the byte layout, with eGewicht
        ''' first in the stream.
        ''' </summary>
        Public Property eGewicht As Single
        Public Property iWas As Int16
        Public Property iAnz As Int16
        Public Property iStart As Int16

        ''' <summary>
        ''' Returned by Version only. Serialize does not put it into the bytes.
        ''' </summary>
        Private Const s_Version As Integer = 1

#Region "Constructors"

        Public Sub New()
        End Sub

        ''' <summary>
        ''' Expects bytes produced by Serialize of this class, with the Single first and the three
        ''' Int16 values after it.
        ''' </summary>
        Public Sub New(ByVal transformation As Byte())
            Deserialize(transformation)
        End Sub

#End Region

#Region "Implementation of 'ITransformable'"

        Public ReadOnly Property Version As Integer Implements ITransformable.Version
            Get
                Return s_Version
            End Get
        End Property

        ''' <summary>
        ''' Reads eGewicht first, then iWas, iAnz and iStart, matching Serialize. Swapping two of
        ''' these lines would decode the Single's bytes into Int16 fields, or the reverse.
        ''' </summary>
        Public Sub Deserialize(transformation As Byte()) Implements ITransformable.Deserialize
            Dim a As New ArchiveStream(transformation)
            Try
                Utility.Deserialize(a, eGewicht)
                Utility.Deserialize(a, iWas)
                Utility.Deserialize(a, iAnz)
                Utility.Deserialize(a, iStart)
            Finally
                a.Flush()
                a.Close()
            End Try
        End Sub

#End Region

#Region "Implementation of 'ISimpleCloneable'"

        ''' <summary>
        ''' The four members are value types, so the copy is fully independent of the source.
        ''' </summary>
        Public Function Clone() As GewichtBedingungsZeile Implements ISimpleCloneable(Of GewichtBedingungsZeile).Clone

            Dim gz As New GewichtBedingungsZeile

            gz.eGewicht = eGewicht
            gz.iWas = iWas
            gz.iAnz = iAnz
            gz.iStart = iStart

            Return gz
        End Function

        ''' <summary>
        ''' Must count the same four fields that Serialize writes, because the total is passed to
        ''' the ArchiveStream constructor there.
        ''' </summary>
        Public Function SizeOf() As Integer Implements ITransformable.SizeOf
            Dim size As Integer = 0

            size += Utility.SizeOf(eGewicht)
            size += Utility.SizeOf(iWas)
            size += Utility.SizeOf(iAnz)
            size += Utility.SizeOf(iStart)

            Return size
        End Function

        ''' <summary>
        ''' Writes the same four fields in the order that SizeOf counts them and Deserialize reads
        ''' them.
        ''' </summary>
        Public Function Serialize() As Byte() Implements ITransformable.Serialize
            Dim a As New ArchiveStream(SizeOf())
            Dim b As Byte() = Nothing

            Try
                a.WriteBytes(Utility.Serialize(eGewicht))
                a.WriteBytes(Utility.Serialize(iWas))
                a.WriteBytes(Utility.Serialize(iAnz))
                a.WriteBytes(Utility.Serialize(iStart))

                b = a.ToArray()
            Finally
                a.Flush()
                a.Close()
            End Try

            Return b
        End Function

#End Region

    End Class

    ''' <summary>
    ''' Glasleisten Daten
    ''' </summary>
    Public NotInheritable Class Glasleistendaten
        Implements ISimpleCloneable(Of Glasleistendaten), ITransformable

        ''' <summary>
        ''' The getter hands out the backing array itself, so callers can change single elements in
        ''' place. The setter never replaces that array; it copies values into it, so the length
        ''' stays at three (New Single(2) declares indices 0 to 2). A two-element array, for
        ''' example, throws ArgumentOutOfRangeException and leaves the old values untouched.
        ''' </summary>
        Public Property ePx As Single()
            Get
                Return m_ePx
            End Get
            Set(ByVal value As Single())
                If (value Is Nothing) Then
                    Throw New ArgumentNullException("value")
                End If
                If (m_ePx.Length <> value.Length) Then
                    Throw New ArgumentOutOfRangeException("value")
                End If
                Array.Copy(value, m_ePx, value.Length)
            End Set
        End Property

        ''' <summary>
        ''' Same contract as ePx: a three-element backing array that the setter copies into,
        ''' rejecting Nothing and any other length.
        ''' </summary>
        Public Property ePy As Single()
            Get
                Return m_ePy
            End Get
            Set(ByVal value As Single())
                If (value Is Nothing) Then
                    Throw New ArgumentNullException("value")
                End If
                If (m_ePy.Length <> value.Length) Then
                    Throw New ArgumentOutOfRangeException("value")
                End If
                Array.Copy(value, m_ePy, value.Length)
            End Set
        End Property

        Public Property iAnsSnr As Int16
        Public Property iKorrSeite As Int16
        Public Property bOfwGr180 As Boolean
        ''' <summary>
        ''' Unlike the array setters, this one keeps the given FixedString reference once its Length
        ''' matches the current one. After assignment, the caller and this object share that
        ''' instance.
        ''' </summary>
        Public Property sVerbArt As FixedString
            Get
                Return m_sVerbArt
            End Get
            Set(ByVal value As FixedString)
                If (value Is Nothing) Then
                    Throw New ArgumentNullException("value")
                End If
                If (m_sVerbArt.Length <> value.Length) Then
                    Throw New ArgumentOutOfRangeException("value")
                End If
                m_sVerbArt = value
            End Set
        End Property

        Private Const s_Version As Integer = 1

        ''' <summary>
        ''' The field initializers create the backing arrays before either constructor body runs.
        ''' That gives the setters' length checks a current length to compare against during
        ''' Deserialize in the byte constructor.
        ''' </summary>
        Private m_ePx As Single() = New Single(2) {}
        Private m_ePy As Single() = New Single(2) {}
        ''' <summary>
        ''' Its Length is what the sVerbArt setter compares every new value against.
        ''' </summary>
        Private m_sVerbArt As FixedString = New FixedString(1)

#Region "Constructors"

        ''' <summary>
        ''' Hands both coordinate arrays and 0F to Utility.Initialize. The byte constructor skips
        ''' this step and lets Deserialize fill the arrays.
        ''' </summary>
        Public Sub New()
            Utility.Initialize(Of Single)(ePx, 0F)
            Utility.Initialize(Of Single)(ePy, 0F)
        End Sub

        Public Sub New(ByVal transformation As Byte())
            Deserialize(transformation)
        End Sub

#End Region

#Region "Implementation of 'ITransformable'"

        Public ReadOnly Property Version As Integer Implements ITransformable.Version
            Get
                Return s_Version
            End Get
        End Property

        ''' <summary>
        ''' Reads ePx, ePy, the two Int16 values, the Boolean and sVerbArt, in that order. Any value
        ''' written back through the array properties or sVerbArt meets their setter checks. A
        ''' restored array whose length is not three, or a FixedString with another Length, raises
        ''' ArgumentOutOfRangeException.
        ''' </summary>
        Public Sub Deserialize(transformation As Byte()) Implements ITransformable.Deserialize
            Dim a As New ArchiveStream(transformation)
            Try
                Utility.Deserialize(a, ePx)
                Utility.Deserialize(a, ePy)
                Utility.Deserialize(a, iAnsSnr)
                Utility.Deserialize(a, iKorrSeite)
                Utility.Deserialize(a, bOfwGr180)
                Utility.Deserialize(a, sVerbArt)
            Finally
                a.Flush()
                a.Close()
            End Try
        End Sub

#End Region

#Region "Implementation of 'ISimpleCloneable'"

        ''' <summary>
        ''' Array.Copy fills the new instance's own preallocated arrays, so later element changes on
        ''' either object stay separate. sVerbArt is given its Clone result, because assigning the
        ''' instance itself would leave both objects holding the same reference.
        ''' </summary>
        Public Function Clone() As Glasleistendaten Implements ISimpleCloneable(Of Glasleistendaten).Clone
            Dim gl As New Glasleistendaten

            Array.Copy(ePx, gl.ePx, ePx.Length)
            Array.Copy(ePy, gl.ePy, ePy.Length)
            gl.iAnsSnr = iAnsSnr
            gl.iKorrSeite = iKorrSeite
            gl.bOfwGr180 = bOfwGr180
            gl.sVerbArt = sVerbArt.Clone()

            Return gl
        End Function

        ''' <summary>
        ''' Sums the six fields in the order Serialize writes them. The arrays and sVerbArt
        ''' contribute whatever Utility.SizeOf reports for their fixed lengths.
        ''' </summary>
        Public Function SizeOf() As Integer Implements ITransformable.SizeOf
            Dim size As Integer = 0

            size += Utility.SizeOf(ePx)
            size += Utility.SizeOf(ePy)
            size += Utility.SizeOf(iAnsSnr)
            size += Utility.SizeOf(iKorrSeite)
            size += Utility.SizeOf(bOfwGr180)
            size += Utility.SizeOf(sVerbArt)

            Return size
        End Function

        ''' <summary>
        ''' Writes both arrays first, then the scalar fields and sVerbArt last. This is the sequence
        ''' Deserialize and SizeOf follow.
        ''' </summary>
        Public Function Serialize() As Byte() Implements ITransformable.Serialize
            Dim a As New ArchiveStream(SizeOf())
            Dim b As Byte() = Nothing

            Try
                a.WriteBytes(Utility.Serialize(ePx))
                a.WriteBytes(Utility.Serialize(ePy))
                a.WriteBytes(Utility.Serialize(iAnsSnr))
                a.WriteBytes(Utility.Serialize(iKorrSeite))
                a.WriteBytes(Utility.Serialize(bOfwGr180))
                a.WriteBytes(Utility.Serialize(sVerbArt))

                b = a.ToArray()
            Finally
                a.Flush()
                a.Close()
            End Try

            Return b
        End Function

#End Region

    End Class

    ''' <summary>
    ''' Allgemeine Zeile glasblätter-Mk MUF
    ''' </summary>
    Public NotInheritable Class GlasMkAllg
        Implements ISimpleCloneable(Of GlasMkAllg), ITransformable

        ''' <summary>
        ''' Three Int16 values. The getter returns the live backing array, and the setter copies
        ''' into it, rejecting Nothing and any length other than three.
        ''' </summary>
        Public Property iAnz As Int16()
            Get
                Return m_iAnz
            End Get
            Set(ByVal value As Int16())
                If (value Is Nothing) Then
                    Throw New ArgumentNullException("value")
                End If
                If (m_iAnz.Length <> value.Length) Then
                    Throw New ArgumentOutOfRangeException("value")
                End If
                Array.Copy(value, m_iAnz, value.Length)
            End Set
        End Property

        ''' <summary>
        ''' Three Single values, with the same copy-in setter and fixed length as iAnz.
        ''' </summary>
        Public Property eFalzTiefe As Single()
            Get
                Return m_eFalzTiefe
            End Get
            Set(ByVal value As Single())
                If (value Is Nothing) Then
                    Throw New ArgumentNullException("value")
                End If
                If (m_eFalzTiefe.Length <> value.Length) Then
                    Throw New ArgumentOutOfRangeException("value")
                End If
                Array.Copy(value, m_eFalzTiefe, value.Length)
            End Set
        End Property

        ''' <summary>
        ''' Only Nothing is rejected here. Any FixedStringCollection is stored by reference without
        ''' a size check, unlike the array properties.
        ''' </summary>
        Public Property sFalzwechsel As FixedStringCollection
            Get
                Return m_sFalzwechsel
            End Get
            Set(ByVal value As FixedStringCollection)
                If (value Is Nothing) Then
                    Throw New ArgumentNullException("value")
                End If
                m_sFalzwechsel = value
            End Set
        End Property

        Private Const s_Version As Integer = 1

        Private m_iAnz As Int16() = New Int16(2) {}
        Private m_eFalzTiefe As Single() = New Single(2) {}
        ''' <summary>
        ''' Created by the field initializer, so the byte constructor already has a collection in
        ''' place before Deserialize runs.
        ''' </summary>
        Private m_sFalzwechsel As FixedStringCollection = New FixedStringCollection(2, 1)

#Region "Constructors"

        Public Sub New()
            ' New Int16 is the default value 0, matching the 0F passed for eFalzTiefe.
            Utility.Initialize(Of Int16)(iAnz, New Int16)
            Utility.Initialize(Of Single)(eFalzTiefe, 0F)
        End Sub

        ''' <summary>
        ''' Expects bytes written by Serialize of this class. The fixed arrays and the collection
        ''' already exist from the field initializers when Deserialize starts.
        ''' </summary>
        Public Sub New(ByVal transformation As Byte())
            Deserialize(transformation)
        End Sub

#End Region

#Region "Implementation of 'ITransformable'"

        Public ReadOnly Property Version As Integer Implements ITransformable.Version
            Get
                Return s_Version
            End Get
        End Property

        ''' <summary>
        ''' The order iAnz, eFalzTiefe, sFalzwechsel must match both Serialize and SizeOf. Restored
        ''' arrays pass through the three-element setter checks if they are written back through the
        ''' properties.
        ''' </summary>
        Public Sub Deserialize(transformation As Byte()) Implements ITransformable.Deserialize
            Dim a As New ArchiveStream(transformation)
            Try
                Utility.Deserialize(a, iAnz)
                Utility.Deserialize(a, eFalzTiefe)
                Utility.Deserialize(a, sFalzwechsel)
            Finally
                a.Flush()
                a.Close()
            End Try
        End Sub

#End Region

#Region "Implementation of 'ISimpleCloneable'"

        ''' <summary>
        ''' The arrays are copied element by element into the new instance's arrays. sFalzwechsel is
        ''' replaced by its Clone result, so the two objects do not hold the same collection
        ''' reference.
        ''' </summary>
        Public Function Clone() As GlasMkAllg Implements ISimpleCloneable(Of GlasMkAllg).Clone
            Dim gma As New GlasMkAllg

            Array.Copy(iAnz, gma.iAnz, iAnz.Length)
            Array.Copy(eFalzTiefe, gma.eFalzTiefe, eFalzTiefe.Length)
            gma.sFalzwechsel = sFalzwechsel.Clone()

            Return gma
        End Function

        ''' <summary>
        ''' Counts the three members in the same order that Serialize writes them.
        ''' </summary>
        Public Function SizeOf() As Integer Implements ITransformable.SizeOf
            Dim size As Integer = 0

            size += Utility.SizeOf(iAnz)
            size += Utility.SizeOf(eFalzTiefe)
            size += Utility.SizeOf(sFalzwechsel)

            Return size
        End Function

        ''' <summary>
        ''' Writes iAnz, eFalzTiefe and sFalzwechsel in that order and returns the collected bytes.
        ''' Flush and Close run in Finally.
        ''' </summary>
        Public Function Serialize() As Byte() Implements ITransformable.Serialize
            Dim a As New ArchiveStream(SizeOf())
            Dim b As Byte() = Nothing

            Try
                a.WriteBytes(Utility.Serialize(iAnz))
                a.WriteBytes(Utility.Serialize(eFalzTiefe))
                a.WriteBytes(Utility.Serialize(sFalzwechsel))

                b = a.ToArray()
            Finally
                a.Flush()
                a.Close()
            End Try

            Return b
        End Function

#End Region

    End Class

    ''' <summary>
    ''' Mutterstruktur für alle Informationen für die Verarbeitung einer Scheibenkombination
    ''' </summary>
    Public NotInheritable Class GlasProdukt
        Implements ISimpleCloneable(Of GlasProdukt)

        ''' <summary>
        ''' This record has no Serialize or Deserialize. Clone is its only way to produce a copy, so
        ''' every new field needs a line there.
        ''' </summary>
        Public Property dGewicht As Double
        Public Property eDicke As Single
        ''' <summary>
        ''' Two-element backing array (New Single(1)). The setter copies values into it and rejects
        ''' any other length, so eVglGroesse always has exactly two entries.
        ''' </summary>
        Public Property eVglGroesse As Single()
            Get
                Return m_eVglGroesse
            End Get
            Set(ByVal value As Single())
                If (value Is Nothing) Then
                    Throw New ArgumentNullException("value")
                End If
                If (m_eVglGroesse.Length <> value.Length) Then
                    Throw New ArgumentOutOfRangeException("value")
                End If
                Array.Copy(value, m_eVglGroesse, value.Length)
            End Set
        End Property
        Public Property iFehlerKz As Integer
        Public Property iChByte As Integer
        Public Property bSandwich As Boolean
        Public Property bSandwichArtikelAusgeben As Boolean
        Public Property bSandwichTextAlsProdukt As Boolean
        Public Property bFolgeGlas As Boolean
        Public Property bBelegt As Boolean
        Public Property bValid As Boolean
        Public Property bAuswertProduktRegeln As Boolean
        Public Property bPreisAufAnfrage As Boolean
        Public Property bNeedsPermission As Boolean
        Public Property bBearbeitungGesperrt As Boolean
        Public Property bTechWerteOutOfDate As Boolean
        Public Property bDrehbar As Boolean
        Public Property bFehlerVorhanden As Boolean
        Public Property bFehlerAusgegeben As Boolean
        Public Property bAustauschStatusSetzen As Boolean
        Public Property bFehlerIstStatus As Boolean
        Public Property bPrfStatusSetzen As Boolean
        ''' <summary>
        ''' Four Boolean flags behind the same fixed-length, copy-in setter used by the other
        ''' arrays.
        ''' </summary>
        Public Property bBmodus As Boolean()
            Get
                Return m_bBmodus
            End Get
            Set(ByVal value As Boolean())
                If (value Is Nothing) Then
                    Throw New ArgumentNullException("value")
                End If
                If (m_bBmodus.Length <> value.Length) Then
                    Throw New ArgumentOutOfRangeException("value")
                End If
                Array.Copy(value, m_bBmodus, value.Length)
            End Set
        End Property
        Public Property iMerkmale As Int16
        ''' <summary>
        ''' Four slots (New GlasProduktScheibe(3)). The setter copies element references out of the
        ''' caller's array, so afterwards both arrays point at the same GlasProduktScheibe objects,
        ''' and a change to one of them is visible through both.
        ''' </summary>
        Public Property tGlas As GlasProduktScheibe()
            Get
                Return m_tGlas
            End Get
            Set(ByVal value As GlasProduktScheibe())
                If (value Is Nothing) Then
                    Throw New ArgumentNullException("value")
                End If
                If (m_tGlas.Length <> value.Length) Then
                    Throw New ArgumentOutOfRangeException("value")
                End If
                Array.Copy(value, m_tGlas, value.Length)
            End Set
        End Property
        ''' <summary>
        ''' Three slots (New GlasProduktSZR(2)). The copy-in setter shares element references with
        ''' the caller, just as tGlas does.
        ''' </summary>
        Public Property tSZR As GlasProduktSZR()
            Get
                Return m_tSZR
            End Get
            Set(ByVal value As GlasProduktSZR())
                If (value Is Nothing) Then
                    Throw New ArgumentNullException("value")
                End If
                If (m_tSZR.Length <> value.Length) Then
                    Throw New ArgumentOutOfRangeException("value")
                End If
                Array.Copy(value, m_tSZR, value.Length)
            End Set
        End Property
        ''' <summary>
        ''' After the null check, the given object is stored by reference, so the caller keeps a
        ''' handle to it. Clone uses tRV.Clone() instead of passing this instance on.
        ''' </summary>
        Public Property tRV As GlasProduktRandVerbund
            Get
                Return m_tRV
            End Get
            Set(ByVal value As GlasProduktRandVerbund)
                If (value Is Nothing) Then
                    Throw New ArgumentNullException("value")
                End If
                m_tRV = value
            End Set
        End Property
        ''' <summary>
        ''' Same by-reference setter as tRV. Clone assigns the result of tTW.Clone().
        ''' </summary>
        Public Property tTW As GlasProduktTechnischeWerte
            Get
                Return m_tTW
            End Get
            Set(ByVal value As GlasProduktTechnischeWerte)
                If (value Is Nothing) Then
                    Throw New ArgumentNullException("value")
                End If
                m_tTW = value
            End Set
        End Property
        ''' <summary>
        ''' Same by-reference setter as tRV. Clone assigns the result of tGrz.Clone().
        ''' </summary>
        Public Property tGrz As GlasProduktGrenzen
            Get
                Return m_tGrz
            End Get
            Set(ByVal value As GlasProduktGrenzen)
                If (value Is Nothing) Then
                    Throw New ArgumentNullException("value")
                End If
                m_tGrz = value
            End Set
        End Property
        ''' <summary>
        ''' Each scalar string property rejects Nothing and its field starts as String.Empty, so
        ''' readers of these properties never see Nothing.
        ''' </summary>
        Public Property sStdProdukt As String
            Get
                Return m_sStdProdukt
            End Get
            Set(ByVal value As String)
                If (value Is Nothing) Then
                    Throw New ArgumentNullException("value")
                End If
                m_sStdProdukt = value
            End Set
        End Property
        Public Property sProdukt As String
            Get
                Return m_sProdukt
            End Get
            Set(ByVal value As String)
                If (value Is Nothing) Then
                    Throw New ArgumentNullException("value")
                End If
                m_sProdukt = value
            End Set
        End Property
        Public Property sLieferant As String
            Get
                Return m_sLieferant
            End Get
            Set(ByVal value As String)
                If (value Is Nothing) Then
                    Throw New ArgumentNullException("value")
                End If
                m_sLieferant = value
            End Set
        End Property
        Public Property sProduktBez As String
            Get
                Return m_sProduktBez
            End Get
            Set(ByVal value As String)
                If (value Is Nothing) Then
                    Throw New ArgumentNullException("value")
                End If
                m_sProduktBez = value
            End Set
        End Property
        ''' <summary>
        ''' Two entries. Unlike the scalar strings, single elements are not checked, and the
        ''' getter's array lets a caller put Nothing into any slot.
        ''' </summary>
        Public Property sProduktText As String()
            Get
                Return m_sProduktText
            End Get
            Set(ByVal value As String())
                If (value Is Nothing) Then
                    Throw New ArgumentNullException("value")
                End If
                If (m_sProduktText.Length <> value.Length) Then
                    Throw New ArgumentOutOfRangeException("value")
                End If
                Array.Copy(value, m_sProduktText, value.Length)
            End Set
        End Property
        ''' <summary>
        ''' Two entries, with the same copy-in setter and unchecked elements as sProduktText.
        ''' </summary>
        Public Property sDruckTextErf As String()
            Get
                Return m_sDruckTextErf
            End Get
            Set(ByVal value As String())
                If (value Is Nothing) Then
                    Throw New ArgumentNullException("value")
                End If
                If (m_sDruckTextErf.Length <> value.Length) Then
                    Throw New ArgumentOutOfRangeException("value")
                End If
                Array.Copy(value, m_sDruckTextErf, value.Length)
            End Set
        End Property
        Public Property sPreisGruppe As String
            Get
                Return m_sPreisGruppe
            End Get
            Set(ByVal value As String)
                If (value Is Nothing) Then
                    Throw New ArgumentNullException("value")
                End If
                m_sPreisGruppe = value
            End Set
        End Property
        Public Property sSortKz As String
            Get
                Return m_sSortKz
            End Get
            Set(ByVal value As String)
                If (value Is Nothing) Then
                    Throw New ArgumentNullException("value")
                End If
                m_sSortKz = value
            End Set
        End Property
        Public Property sPermittedBy As String
            Get
                Return m_sPermittedBy
            End Get
            Set(ByVal value As String)
                If (value Is Nothing) Then
                    Throw New ArgumentNullException("value")
                End If
                m_sPermittedBy = value
            End Set
        End Property
        Public Property sPermittedAt As String
            Get
                Return m_sPermittedAt
            End Get
            Set(ByVal value As String)
                If (value Is Nothing) Then
                    Throw New ArgumentNullException("value")
                End If
                m_sPermittedAt = value
            End Set
        End Property
        Public Property sFehlerTexte As String
            Get
                Return m_sFehlerTexte
            End Get
            Set(ByVal value As String)
                If (value Is Nothing) Then
                    Throw New ArgumentNullException("value")
                End If
                m_sFehlerTexte = value
            End Set
        End Property
        Public Property sFehlerKode As String
            Get
                Return m_sFehlerKode
            End Get
            Set(ByVal value As String)
                If (value Is Nothing) Then
                    Throw New ArgumentNullException("value")
                End If
                m_sFehlerKode = value
            End Set
        End Property
        Public Property sFehlerTyp As String
            Get
                Return m_sFehlerTyp
            End Get
            Set(ByVal value As String)
                If (value Is Nothing) Then
                    Throw New ArgumentNullException("value")
                End If
                m_sFehlerTyp = value
            End Set
        End Property

        ''' <summary>
        ''' These lengths are fixed here and never change afterwards, because every array setter
        ''' copies into the existing array. eVglGroesse has 2, bBmodus 4, tGlas 4 and tSZR 3, and
        ''' the two text arrays below have 2 each.
        ''' </summary>
        Private m_eVglGroesse As Single() = New Single(1) {}
        Private m_bBmodus As Boolean() = New Boolean(3) {}
        Private m_tGlas As GlasProduktScheibe() = New GlasProduktScheibe(3) {}
        Private m_tSZR As GlasProduktSZR() = New GlasProduktSZR(2) {}
        Private m_tRV As GlasProduktRandVerbund = New GlasProduktRandVerbund
        Private m_tTW As GlasProduktTechnischeWerte = New GlasProduktTechnischeWerte
        Private m_tGrz As GlasProduktGrenzen = New GlasProduktGrenzen

        Private m_sStdProdukt As String = String.Empty
        Private m_sProdukt As String = String.Empty
        Private m_sLieferant As String = String.Empty
        Private m_sProduktBez As String = String.Empty
        Private m_sProduktText As String() = New String(1) {}
        Private m_sDruckTextErf As String() = New String(1) {}
        Private m_sPreisGruppe As String = String.Empty
        Private m_sSortKz As String = String.Empty
        Private m_sPermittedBy As String = String.Empty
        Private m_sPermittedAt As String = String.Empty
        Private m_sFehlerTexte As String = String.Empty
        Private m_sFehlerKode As String = String.Empty
        Private m_sFehlerTyp As String = String.Empty

#Region "Constructors"

        ''' <summary>
        ''' Passes eVglGroesse, bBmodus and the two text arrays to Utility.Initialize with 0F, False
        ''' and String.Empty. The two record arrays are passed without a value argument.
        ''' </summary>
        Public Sub New()
            Utility.Initialize(Of Single)(eVglGroesse, 0F)
            Utility.Initialize(Of Boolean)(bBmodus, False)
            Utility.Initialize(Of GlasProduktScheibe)(tGlas)
            Utility.Initialize(Of GlasProduktSZR)(tSZR)
            Utility.Initialize(Of String)(sProduktText, String.Empty)
            Utility.Initialize(Of String)(sDruckTextErf, String.Empty)
        End Sub

#End Region

#Region "Implementation of 'ISimpleCloneable'"

        ''' <summary>
        ''' Copies in declaration order. Value fields are assigned, fixed arrays go through
        ''' Array.Copy into the new object's arrays, and nested records go through their Clone
        ''' methods. Strings are assigned directly, which is enough because .NET strings are
        ''' immutable. A field missing from this list silently keeps its default in the copy.
        ''' </summary>
        Public Function Clone() As GlasProdukt Implements ISimpleCloneable(Of GlasProdukt).Clone
            Dim gp As New GlasProdukt

            gp.dGewicht = dGewicht
            gp.eDicke = eDicke
            Array.Copy(eVglGroesse, gp.eVglGroesse, eVglGroesse.Length)
            gp.iFehlerKz = iFehlerKz
            gp.iChByte = iChByte
            gp.bSandwich = bSandwich
            gp.bSandwichArtikelAusgeben = bSandwichArtikelAusgeben
            gp.bSandwichTextAlsProdukt = bSandwichTextAlsProdukt
            gp.bFolgeGlas = bFolgeGlas
            gp.bBelegt = bBelegt
            gp.bValid = bValid
            gp.bAuswertProduktRegeln = bAuswertProduktRegeln
            gp.bPreisAufAnfrage = bPreisAufAnfrage
            gp.bNeedsPermission = bNeedsPermission
            gp.bBearbeitungGesperrt = bBearbeitungGesperrt
            gp.bTechWerteOutOfDate = bTechWerteOutOfDate
            gp.bDrehbar = bDrehbar
            gp.bFehlerVorhanden = bFehlerVorhanden
            gp.bFehlerAusgegeben = bFehlerAusgegeben
            gp.bAustauschStatusSetzen = bAustauschStatusSetzen
            gp.bFehlerIstStatus = bFehlerIstStatus
            gp.bPrfStatusSetzen = bPrfStatusSetzen
            Array.Copy(bBmodus, gp.bBmodus, bBmodus.Length)
            gp.iMerkmale = iMerkmale
            ' tGlas and tSZR go through Utility.Clone into gp's own preallocated arrays. A plain
            ' Array.Copy would copy only the element references.
            Utility.Clone(tGlas, gp.tGlas)
            Utility.Clone(tSZR, gp.tSZR)
            ' Each nested record is assigned through its property, so the clone passes the same
            ' null check as any other caller.
            gp.tRV = tRV.Clone()
            gp.tTW = tTW.Clone()
            gp.tGrz = tGrz.Clone()
            gp.sStdProdukt = sStdProdukt
            gp.sProdukt = sProdukt
            gp.sLieferant = sLieferant
            gp.sProduktBez = sProduktBez
            ' The text arrays also use Utility.Clone. gp's constructor has already given them two
            ' entries each.
            Utility.Clone(sProduktText, gp.sProduktText)
            Utility.Clone(sDruckTextErf, gp.sDruckTextErf)
            gp.sPreisGruppe = sPreisGruppe
            gp.sSortKz = sSortKz
            gp.sPermittedBy = sPermittedBy
            gp.sPermittedAt = sPermittedAt
            gp.sFehlerTexte = sFehlerTexte
            gp.sFehlerKode = sFehlerKode
            gp.sFehlerTyp = sFehlerTyp

            Return gp
        End Function

#End Region

    End Class

    ''' <summary>
    ''' Datensatz für Fehlertexte aus sifehler
    ''' </summary>
    Public NotInheritable Class GlasProduktFehler
        Implements ISimpleCloneable(Of GlasProduktFehler), IEquatable(Of GlasProduktFehler)

        ''' <summary>
        ''' Code and type of one error record. Only the code and the text take part in Equals.
        ''' </summary>
        Public Property iErrorKode As Int16
        Public Property iErrorTyp As Int16
        Public Property sErrorText As String
            Get
                Return m_sErrorText
            End Get
            Set(ByVal value As String)
                If (value Is Nothing) Then
                    Throw New ArgumentNullException("value")
                End If
                m_sErrorText = value
            End Set
        End Property

        ''' <summary>
        ''' Starts as String.Empty and the setter refuses Nothing, so this side of Equals never
        ''' holds a null text.
        ''' </summary>
        Private m_sErrorText As String = String.Empty

#Region "Constructors"

        Public Sub New()
        End Sub

#End Region

#Region "Implementation of 'ISimpleCloneable'"

        ''' <summary>
        ''' The members are value types and a string, so plain assignment gives an independent copy.
        ''' </summary>
        Public Function Clone() As GlasProduktFehler Implements ISimpleCloneable(Of GlasProduktFehler).Clone
            Dim gf As New GlasProduktFehler

            gf.iErrorKode = iErrorKode
            gf.iErrorTyp = iErrorTyp
            gf.sErrorText = sErrorText

            Return gf
        End Function

#End Region

#Region "Implementation of 'IEquatable'"

        ''' <summary>
        ''' Two records are equal when iErrorKode and sErrorText match, and iErrorTyp is ignored.
        ''' Code 5 with type 1 therefore equals code 5 with type 2 when the texts agree. The text
        ''' comparison uses VB's = operator, so its case handling follows the Option Compare setting
        ''' in effect. other must not be Nothing, because its fields are read without a check.
        ''' </summary>
        Public Overloads Function Equals(ByVal other As GlasProduktFehler) As Boolean Implements IEquatable(Of GlasProduktFehler).Equals
            If iErrorKode = other.iErrorKode AndAlso _
                sErrorText = other.sErrorText Then
                Return True
            End If

            Return False
        End Function

#End Region

    End Class

End Namespace
