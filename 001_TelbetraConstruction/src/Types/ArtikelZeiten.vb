Imports Telbetra.Framework

Namespace Types

    ''' <summary>
    ''' Stellt die Konturpunkte im aussen bzw. innenmasse bereit.
    ''' </summary>
    Public NotInheritable Class ArtikelZeiten
        Implements ISimpleCloneable(Of ArtikelZeiten), ITransformable

#Region "Konstanten, Klassenspezifisch"
        ''' <summary>
        ''' Die aktuelle Version fuer die Serialisierung
        ''' Define zur Deklaration und eindeutigen Identifikation der verwendeten Version
        ''' </summary>
        Private Const s_Version As Integer = 1

#End Region

#Region "Konstrukor, Klassenformair"
        Public Sub New()

            'Nix

        End Sub


        ''' <summary>
        ''' Erstellt eine Konturpunkt aus dem uebergebenen Array
        ''' </summary>
        Public Sub New(ByVal transformation As Byte())
            ' Expects the layout Serialize writes: eZeit (Single) followed by iPlatz (Short).
            Me.Deserialize(transformation)
        End Sub
#End Region

#Region "Eigenschaften, Klassenspezifisch"

        Public Property eZeit As Single

        Public Property iPlatz As Short

#End Region

#Region "ITransformable Window Member"
        ''' <summary>
        ''' Die aktuelle Version fuer die Serialisierung
        ''' </summary>
        Public ReadOnly Property Version() As Integer Implements ITransformable.Version
            Get
                Return s_Version
            End Get
        End Property

        ''' <summary>
        ''' Deserialisiert die Klasse [Transformation nach Objekt]
        ''' </summary>
        ''' <param name="transformation">Quellbytes</param>
        Public Sub Deserialize(ByVal transformation() As Byte) Implements ITransformable.Deserialize
            ' Read order must match Serialize. The bytes carry no version number, so reordering or
            ' adding a field makes bytes written earlier land in the wrong members.
            Dim archieve As New Framework.IO.ArchiveStream(transformation)
            Try
                Utility.Deserialize(archieve, Me.eZeit)
                Utility.Deserialize(archieve, Me.iPlatz)
            Finally
                ' Runs even when a read fails, so the stream is closed before the exception leaves
                ' this method.
                archieve.Flush()
                archieve.Close()
            End Try 'archieve
        End Sub
#End Region

#Region "ISimpleCloneable Window Member"
        Public Function Clone() As ArtikelZeiten Implements ISimpleCloneable(Of ArtikelZeiten).Clone

            Return New ArtikelZeiten With {
                .eZeit = Me.eZeit,
                .iPlatz = Me.iPlatz
            }

        End Function
#End Region

#Region "ITransformable Window Member"
        ''' <summary>
        ''' Liefert die Laenge des Byte-Arrays fuer die Serialisierung
        ''' </summary>
        Public Function SizeOf() As Integer Implements ITransformable.SizeOf
            ' iPlatz is counted with its Short size, not a Single's. SizeOf must list exactly the
            ' members Serialize writes, in the same types.
            Return 0 + _
                Utility.SizeOf(Me.eZeit) + _
                Utility.SizeOf(Me.iPlatz)
        End Function

        ''' <summary>
        ''' Serialisiert die Klasse [Objekt nach Transformation]
        ''' </summary>
        ''' <returns>Transformiertes Array</returns>
        Public Function Serialize() As Byte() Implements ITransformable.Serialize
            ' The buffer is sized from SizeOf before writing, so the fields written below and the
            ' fields counted there must stay in step.
            Dim ptrArchive As New Framework.IO.ArchiveStream(Me.SizeOf)
            Dim result() As Byte = Nothing

            Try
                ptrArchive.WriteBytes(Utility.Serialize(Me.eZeit))
                ptrArchive.WriteBytes(Utility.Serialize(Me.iPlatz))

                result = ptrArchive.ToArray()
            Finally
                ptrArchive.Flush()
                ptrArchive.Close()
            End Try 'ptrArchive

            Return result
        End Function
#End Region
    End Class

End Namespace
