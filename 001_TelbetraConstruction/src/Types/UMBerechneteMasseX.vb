' Packs one descriptor of four values into a byte series and rebuilds it from one. Serialize first
' asks SizeOf for the buffer size, then writes sWas, iIdx, iBedingNr and sBerechnetAus in that
' order. Deserialize reads them back in the same order into the objects the instance already
' holds, and the byte-array constructor runs that read straight after the field initializers.
' Clone gives an independent copy by cloning each nested object. SizeOf, Serialize and Deserialize
' must name the same fields in the same order, or bytes written by one no longer match what
' another reads.
#Region "Imports"

Imports Telbetra
Imports Telbetra.Framework.IO
Imports Telbetra.Framework.Math
#End Region

Namespace Types
    ''' <summary>
    ''' Deskriptor für Berechnete Massen
    ''' </summary>
    Public NotInheritable Class UMBerechneteMasseX
        Implements ISimpleCloneable(Of UMBerechneteMasseX)
        Implements ITransformable

#Region "Fields"
        ''' <summary>
        ''' Exposed only through the Version property; Serialize does not write it into the byte
        ''' series.
        ''' </summary>
        Private Const s_Version As Integer = 1
#End Region

#Region "Ctor & finalizer"

        ''' <summary>
        ''' Initializes a new instance of the <see cref="UMBerechneteMasseX" /> class.
        ''' </summary>
        Public Sub New()
        End Sub

        ''' <summary>
        ''' Initializes a new instance of the <see cref="UMBerechneteMasseX" /> class.
        ''' </summary>
        Public Sub New(transformation As Byte())
            ' Field initializers have run before this body, so every nested object exists when
            ' Deserialize fills it in place.
            Deserialize(transformation)
        End Sub
#End Region

#Region "Public Properties"

        ''' <summary>
        ''' The setter accepts any byte, so nothing here limits the value to the 0 and 1 listed
        ''' below.
        ''' </summary>
        Private m_sWas As Byte
        ''' <summary>
        ''' 0=Masse
        ''' 1=Dichten
        ''' </summary>
        Public Property sWas As Byte
            Get
                Return m_sWas
            End Get
            Set(value As Byte)
                m_sWas = value
            End Set
        End Property

        ''' <summary>
        ''' Never Nothing, because the initializer creates it and the setter rejects Nothing;
        ''' Deserialize, SizeOf and Serialize depend on that. The getter hands out the held
        ''' instance, so changes made through it change this descriptor.
        ''' </summary>
        Private m_iIdx As New Byte2()
        Public Property iIdx As Byte2
            Get
                Return m_iIdx
            End Get
            Set(value As Byte2)
                If value Is Nothing Then
                    Throw New ArgumentNullException("value")
                End If
                m_iIdx = value
            End Set
        End Property

        Private m_iBedingNr As New Byte2()
        Public Property iBedingNr As Byte2
            Get
                Return m_iBedingNr
            End Get
            Set(value As Byte2)
                If value Is Nothing Then
                    Throw New ArgumentNullException("value")
                End If
                m_iBedingNr = value
            End Set
        End Property

        Private m_sBerechnetAus As New Byte49X()
        Public Property sBerechnetAus As Byte49X
            Get
                Return m_sBerechnetAus
            End Get
            Set(value As Byte49X)
                If value Is Nothing Then
                    Throw New ArgumentNullException("value")
                End If
                m_sBerechnetAus = value
            End Set
        End Property

#End Region

#Region "ITransformable"

        Public ReadOnly Property Version As Integer Implements ITransformable.Version
            Get
                Return s_Version
            End Get
        End Property

        Public Sub Deserialize(transformation() As Byte) Implements ITransformable.Deserialize
            Dim stream As New ArchiveStream(transformation)
            Try
                ' A property passed as an argument: if the parameter is ByRef, Visual Basic writes
                ' the value read back through the setter after the call returns.
                Utility.Deserialize(Of Byte)(stream, Me.sWas)
                ' The cast result cannot be assigned to, so the nested object is filled in place
                ' and the field keeps the same instance.
                Utility.Deserialize(stream, DirectCast(Me.iIdx, ITransformable))
                Utility.Deserialize(stream, DirectCast(Me.iBedingNr, ITransformable))
                Utility.Deserialize(stream, DirectCast(Me.sBerechnetAus, ITransformable))
            Finally
                ' Runs even when a read throws, so the stream is closed before the exception
                ' leaves; fields read before the failure keep their new values.
                stream.Flush()
                stream.Close()
            End Try
        End Sub

#End Region

        Public Function Clone() As UMBerechneteMasseX Implements ISimpleCloneable(Of UMBerechneteMasseX).Clone
            ' Each nested object is cloned so that the copy shares no instance with the original;
            ' sWas is a value and copies directly.
            Return New UMBerechneteMasseX() With {
                    .sWas = Me.sWas,
                    .iIdx = Me.iIdx.Clone(),
                    .iBedingNr = Me.iBedingNr.Clone(),
                    .sBerechnetAus = Me.sBerechnetAus.Clone()
                    }
        End Function

        ''' <summary>
        ''' Gibt die Anzahl von Bytes zurück, die für die Serialisierung benötigt werden.
        ''' </summary>
        Public Function SizeOf() As Integer Implements ITransformable.SizeOf
            ' Must list the same fields as Serialize, because its result sets the size of the
            ' stream that Serialize writes into.
            Return 0 +
                Utility.SizeOf(Me.sWas) +
                Utility.SizeOf(DirectCast(Me.iIdx, ITransformable)) +
                Utility.SizeOf(DirectCast(Me.iBedingNr, ITransformable)) +
                Utility.SizeOf(DirectCast(Me.sBerechnetAus, ITransformable))
        End Function

        ''' <summary>
        ''' Erzeugt eine Byte-Serie, die den Inhalt dieser Klasse repräsentiert.
        ''' </summary>
        Public Function Serialize() As Byte() Implements ITransformable.Serialize

            Dim stream As New ArchiveStream(Me.SizeOf())
            Dim transformation As Byte() = Nothing

            Try

                stream.WriteBytes(Utility.Serialize(Me.sWas))
                stream.WriteBytes(Utility.Serialize(DirectCast(Me.iIdx, ITransformable)))
                stream.WriteBytes(Utility.Serialize(DirectCast(Me.iBedingNr, ITransformable)))
                stream.WriteBytes(Utility.Serialize(DirectCast(Me.sBerechnetAus, ITransformable)))

                ' Reached only when every write has succeeded; on an exception the Finally block
                ' closes the stream and nothing is returned.
                transformation = stream.ToArray()

            Finally
                stream.Flush()
                stream.Close()
            End Try

            Return transformation
        End Function
    End Class
End Namespace
