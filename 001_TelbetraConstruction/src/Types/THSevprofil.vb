' Holds one record of four fixed-width texts, three Singles and one character, and converts it to
' and from a byte array through ITransformable. The parameterless constructor creates the four
' FixedString fields at widths 11, 8, 3 and 3; the byte-array constructor runs it first and then
' Deserialize. Serialize writes the eight fields, texts and numbers interleaved, into an
' ArchiveStream sized by SizeOf, and Deserialize reads them back in exactly that order, so all
' three lists have to change together. Clone builds a new instance with separate FixedString
' copies.
Option Strict On

Imports System.Runtime.Serialization
Imports Telbetra.Framework.IO

Namespace Types
<DataContract()> _
Public NotInheritable Class THSevprofil
    Implements ISimpleCloneable(Of THSevprofil)
    Implements ITransformable

#Region " Konstruktoren "

    ''' <summary>
    ''' Each setter passes the field's current Length when rebuilding, so a change of width belongs
    ''' here rather than in the setters.
    ''' </summary>
    Public Sub New()
        MyBase.New()
        m_profnr = New Text.FixedString(11)
        m_skizze = New Text.FixedString(8)
        m_sPrgNr = New Text.FixedString(3)
        m_sKantForm = New Text.FixedString(3)
    End Sub

    ''' <summary>
    ''' Me.New() comes first so that the FixedString fields already exist when Deserialize reads
    ''' into them through the properties.
    ''' </summary>
    Public Sub New(ByVal transformation As Byte())
        Me.New()
        Deserialize(transformation)
    End Sub

#End Region ' Konstruktoren

#Region " Satz-Felder "

    Public Property profnr() As Text.FixedString
        Get
            Return m_profnr
        End Get
        Set(ByVal Value As Text.FixedString)
            If Value Is Nothing Then
                Throw New ArgumentNullException("value")
            End If
            ' The setter rebuilds the field at its current Length from Value and never stores the
            ' caller's instance. Nothing throws ArgumentNullException before the old field is
            ' touched.
            m_profnr = New Text.FixedString(m_profnr.Length, Value)
        End Set
    End Property

    Public Property skizze() As Text.FixedString
        Get
            Return m_skizze
        End Get
        Set(ByVal Value As Text.FixedString)
            If Value Is Nothing Then
                Throw New ArgumentNullException("value")
            End If
            m_skizze = New Text.FixedString(m_skizze.Length, Value)
        End Set
    End Property

    Public Property sPrgNr() As Text.FixedString
        Get
            Return m_sPrgNr
        End Get
        Set(ByVal Value As Text.FixedString)
            If Value Is Nothing Then
                Throw New ArgumentNullException("value")
            End If
            m_sPrgNr = New Text.FixedString(m_sPrgNr.Length, Value)
        End Set
    End Property

    Public Property eZuBrHobel() As Single
        Get
            Return m_eZuBrHobel
        End Get
        Set(ByVal Value As Single)
            m_eZuBrHobel = Value
        End Set
    End Property

    Public Property art() As Char
        Get
            Return m_art
        End Get
        Set(ByVal Value As Char)
            m_art = Value
        End Set
    End Property

    Public Property eKoppl() As Single
        Get
            Return m_eKoppl
        End Get
        Set(ByVal Value As Single)
            m_eKoppl = Value
        End Set
    End Property

    Public Property zakurz() As Single
        Get
            Return m_zakurz
        End Get
        Set(ByVal Value As Single)
            m_zakurz = Value
        End Set
    End Property

    Public Property sKantForm() As Text.FixedString
        Get
            Return m_sKantForm
        End Get
        Set(ByVal Value As Text.FixedString)
            If Value Is Nothing Then
                Throw New ArgumentNullException("value")
            End If
            m_sKantForm = New Text.FixedString(m_sKantForm.Length, Value)
        End Set
    End Property

#End Region ' Satz-Felder

#Region " ITransformable "

    Private Const s_Version As Int32 = 1
    Public ReadOnly Property Version() As Int32 Implements ITransformable.Version
        Get
            Return s_Version
        End Get
    End Property

    ''' <summary>
    ''' Eight reads that mirror Serialize field for field. Moving eKoppl ahead of art, for instance,
    ''' would misalign every field after it. Finally closes the archive even when a read throws, and
    ''' the exception still propagates.
    ''' </summary>
    Public Overloads Sub Deserialize(ByVal transformation As Byte()) Implements ITransformable.Deserialize
        Dim archive As New ArchiveStream(transformation)
        Try
            archive.Deserialize(profnr)
            archive.Deserialize(skizze)
            archive.Deserialize(sPrgNr)
            archive.Deserialize(eZuBrHobel)
            archive.Deserialize(art)
            archive.Deserialize(eKoppl)
            archive.Deserialize(zakurz)
            archive.Deserialize(sKantForm)
        Finally
            archive.Flush()
            archive.Close()
        End Try
    End Sub

#End Region ' ITransformable

#Region " ISimpleCloneable "

    Public Function Clone() As THSevprofil Implements ISimpleCloneable(Of THSevprofil).Clone
        ' Texts get their own FixedString via Clone and are rebuilt again by the setters. The
        ' Singles and the Char are copied by value.
        Return New THSevprofil() With _
        { _
            .profnr = Me.profnr.Clone, _
            .skizze = Me.skizze.Clone, _
            .sPrgNr = Me.sPrgNr.Clone, _
            .eZuBrHobel = Me.eZuBrHobel, _
            .art = Me.art, _
            .eKoppl = Me.eKoppl, _
            .zakurz = Me.zakurz, _
            .sKantForm = Me.sKantForm.Clone _
        }
    End Function

#End Region ' ISimpleCloneable

#Region " private Daten "

    Private m_profnr As Text.FixedString '  fix (TYP=C) ' Profil-Nr.
    Private m_skizze As Text.FixedString '  fix (TYP=C) ' Name/Nr der Zeichnung
    Private m_sPrgNr As Text.FixedString '  fix (TYP=C) ' Angebots-Prog-Nr
    Private m_eZuBrHobel As Single '        rea (TYP=F) ' Zugabe f.d.Hobeln (mm)
    Private m_art As Char  '                int (TYP=D) ' Prf.Art   (P/Verkl/R)
    Private m_eKoppl As Single '            rea (TYP=F) ' zus.Dichtungen in mm
    Private m_zakurz As Single
    Private m_sKantForm As Text.FixedString

#End Region ' private Daten

    ''' <summary>
    ''' Sum of Utility.SizeOf over all eight fields: the fixed texts use the non-generic overload
    ''' and the numbers use the overload typed to their own type.
    ''' </summary>
    Public Function SizeOf() As Int32 Implements ITransformable.SizeOf
        Return 0 + Utility.SizeOf(profnr) + Utility.SizeOf(skizze) + Utility.SizeOf(sPrgNr) + Utility.SizeOf(Of Single)(eZuBrHobel) + Utility.SizeOf(Of Char)(art) + Utility.SizeOf(Of Single)(eKoppl) + Utility.SizeOf(Of Single)(zakurz) + Utility.SizeOf(sKantForm)

    End Function

    ''' <summary>
    ''' ToArray runs inside Try after the last write. A failed write leaves buffer unset, and the
    ''' exception propagates after Finally has flushed and closed the stream.
    ''' </summary>
    Public Function Serialize() As Byte() Implements ITransformable.Serialize
        Dim stream As New ArchiveStream(SizeOf)
        Dim buffer As Byte() = Nothing
        Try
            stream.WriteBytes(Utility.Serialize(profnr))
            stream.WriteBytes(Utility.Serialize(skizze))
            stream.WriteBytes(Utility.Serialize(sPrgNr))
            stream.WriteBytes(Utility.Serialize(Of Single)(eZuBrHobel))
            stream.WriteBytes(Utility.Serialize(Of Char)(art))
            stream.WriteBytes(Utility.Serialize(Of Single)(eKoppl))
            stream.WriteBytes(Utility.Serialize(Of Single)(zakurz))
            stream.WriteBytes(Utility.Serialize(sKantForm))
            buffer = stream.ToArray
        Finally
            stream.Flush()
            stream.Close()
        End Try
        Return buffer
    End Function

End Class ' THSevprofil
End Namespace
