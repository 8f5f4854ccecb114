' Holds a record of two FixedString values (lengths 6 and 4), three Char values, a Single and a
' Short, and converts it to and from bytes with ArchiveStream and Utility. Each FixedString setter
' passes the field's own length into a new FixedString instead of storing the caller's object.
' SizeOf, Serialize and Deserialize all use one order (sKbez, sPreisGrp, sStruSch, sStruV, sStruS,
' eAufschlag, iDicke) and must be changed together.
Option Strict On
Option Explicit On

Imports System.IO
Imports Telbetra.Framework.IO
Imports Telbetra.Construction.Text

Namespace Types

    ''' <summary>
    ''' Klasse Sonderdaten
    ''' </summary>
    Public NotInheritable Class Sonderdaten
        Implements ITransformable
        Implements ISimpleCloneable(Of Sonderdaten)


        ''' <summary>
        ''' Exposed through Version. It is not written into the serialized bytes.
        ''' </summary>
        Private Const s_Version As Integer = 1

        Public Sub New()
            MyBase.New()
        End Sub

        Public Sub New(ByVal transformation As Byte())

            MyBase.New()
            ' Fills the fields from bytes in the layout that Serialize produces.
            Me.Deserialize(transformation)
        End Sub


        ''' <summary>
        ''' Created with length 6. The setter reads that length back from the current value, so
        ''' every replacement is built at 6 as well.
        ''' </summary>
        Private m_sKbez As New FixedString(6)
        Public Property sKbez As FixedString
            Get
                Return Me.m_sKbez
            End Get
            Set(value As FixedString)

                If value Is Nothing Then Throw New ArgumentNullException("value")
                ' A new FixedString is built from the field's current length and the given value,
                ' so the field never holds the caller's object. A value of another length still
                ' yields a FixedString constructed with length 6.
                Me.m_sKbez = New FixedString(Me.m_sKbez.Length, value)
            End Set
        End Property

        ''' <summary>
        ''' Length 4, which the setter keeps in the same way as for sKbez.
        ''' </summary>
        Private m_sPreisGrp As New FixedString(4)
        Public Property sPreisGrp As FixedString
            Get
                Return Me.m_sPreisGrp
            End Get
            Set(value As FixedString)

                If value Is Nothing Then Throw New ArgumentNullException("value")
                Me.m_sPreisGrp = New FixedString(Me.m_sPreisGrp.Length, value)
            End Set
        End Property

        Private m_sStruSch As Char
        Public Property sStruSch As Char
            Get
                Return Me.m_sStruSch
            End Get
            Set(value As Char)
                Me.m_sStruSch = value
            End Set
        End Property

        Private m_sStruV As Char
        Public Property sStruV As Char
            Get
                Return Me.m_sStruV
            End Get
            Set(value As Char)
                Me.m_sStruV = value
            End Set
        End Property

        Private m_sStruS As Char
        Public Property sStruS As Char
            Get
                Return Me.m_sStruS
            End Get
            Set(value As Char)
                Me.m_sStruS = value
            End Set
        End Property

        Private m_eAufschlag As Single
        Public Property eAufschlag As Single
            Get
                Return Me.m_eAufschlag
            End Get
            Set(value As Single)
                Me.m_eAufschlag = value
            End Set
        End Property

        Private m_iDicke As Short
        Public Property iDicke As Short
            Get
                Return Me.m_iDicke
            End Get
            Set(value As Short)
                Me.m_iDicke = value
            End Set
        End Property

#Region " ITransformable Members "

        Public ReadOnly Property Version As Integer Implements ITransformable.Version
            Get
                Return s_Version
            End Get
        End Property

        Public Sub Deserialize(ByVal transformation As Byte()) Implements ITransformable.Deserialize

            Dim source As New ArchiveStream(transformation)
            Try
                ' The two FixedStrings come first, then the three Chars, the Single and the Short,
                ' which is the order Serialize writes them.
                source.Deserialize(Me.sKbez)
                source.Deserialize(Me.sPreisGrp)
                source.Deserialize(Me.sStruSch)
                source.Deserialize(Me.sStruV)
                source.Deserialize(Me.sStruS)
                source.Deserialize(Me.eAufschlag)
                source.Deserialize(Me.iDicke)
            Finally
                source.Flush()
                source.Close()
            End Try
        End Sub

#End Region 'ITransformable Members

#Region " ISimpleCloneable(Of Sonderdaten) "

        Public Function Clone() As Sonderdaten Implements ISimpleCloneable(Of Sonderdaten).Clone
            ' The FixedStrings are cloned and then rebuilt again by their setters, so the copy
            ' shares no FixedString object with this instance. The remaining fields are value
            ' types.
            Return New Sonderdaten() With {.sKbez = Me.sKbez.Clone, .sPreisGrp = Me.sPreisGrp.Clone, .sStruSch = Me.sStruSch, .sStruV = Me.sStruV, .sStruS = Me.sStruS, _
                                           .eAufschlag = Me.eAufschlag, .iDicke = Me.iDicke}
        End Function

#End Region 'ISimpleCloneable(Of Sonderdaten)

        Public Function SizeOf() As Integer Implements ITransformable.SizeOf

            ' Uses the untyped Utility.SizeOf for the FixedStrings and the typed form for the
            ' scalars. The sum sets the buffer capacity in Serialize.
            Return 0 + Utility.SizeOf(Me.sKbez) + _
                        Utility.SizeOf(Me.sPreisGrp) + _
                        Utility.SizeOf(Of Char)(Me.sStruSch) + _
                        Utility.SizeOf(Of Char)(Me.sStruV) + _
                        Utility.SizeOf(Of Char)(Me.sStruS) + _
                        Utility.SizeOf(Of Single)(Me.eAufschlag) + _
                        Utility.SizeOf(Of Short)(Me.iDicke)
        End Function

        Public Function Serialize() As Byte() Implements ITransformable.Serialize

            ' Capacity comes from SizeOf. The result is assigned only once all seven fields have
            ' been written.
            Dim destination As New ArchiveStream(Me.SizeOf)
            Serialize = Nothing
            Try
                destination.WriteBytes(Utility.Serialize(Me.sKbez))
                destination.WriteBytes(Utility.Serialize(Me.sPreisGrp))
                destination.WriteBytes(Utility.Serialize(Of Char)(Me.sStruSch))
                destination.WriteBytes(Utility.Serialize(Of Char)(Me.sStruV))
                destination.WriteBytes(Utility.Serialize(Of Char)(Me.sStruS))
                destination.WriteBytes(Utility.Serialize(Of Single)(Me.eAufschlag))
                destination.WriteBytes(Utility.Serialize(Of Short)(Me.iDicke))

                Serialize = destination.ToArray
            Finally
                ' Flush and Close run on success and failure alike.
                destination.Flush()
                destination.Close()
            End Try
        End Function
    End Class
End Namespace
