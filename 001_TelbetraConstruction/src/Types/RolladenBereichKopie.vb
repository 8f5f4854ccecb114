' Holds seven Short values and an array of eleven Singles, and converts them to and from a byte
' array. The object owns the array: the setter copies values into it instead of replacing it, and
' Clone copies element by element into the new instance's own array. SizeOf, Serialize and
' Deserialize walk the fields in one fixed order, with the array placed between iIdR and
' iBedienGruppe. Clone must be kept in step with that order.
Namespace Types

	Public NotInheritable Class RolladenBereichKopie
        Implements ISimpleCloneable(Of RolladenBereichKopie)
        Implements ITransformable

        ''' <summary>
        ''' Reported through Version but not written into the byte array.
        ''' </summary>
        Private Const s_Version As Integer = 1

        Public Sub New()
            ' Only the parameterless constructor calls this; the byte-array constructor leaves the
            ' array to Deserialize.
            Utility.Initialize(Me.eMasse, 0.0F)
        End Sub

        ''' <summary>
        ''' m_eMasse is already allocated by its field initializer when this runs, so Deserialize
        ''' has an array of the right length to fill.
        ''' </summary>
        Public Sub New(transformation As Byte())
            Deserialize(transformation)
        End Sub

        Property iUrNr As Short

        Property iIdL As Short

        Property iIdR As Short

        ''' <summary>
        ''' In VB, 8 + 2 is the upper bound, so the array has 11 elements with indices 0 to 10.
        ''' </summary>
        Private m_eMasse(8 + 2) As Single

        ''' <summary>
        ''' The getter hands out the internal array itself, so callers who change its elements
        ''' change this object.
        ''' </summary>
        Property eMasse As Single()
            Get
                Return Me.m_eMasse
            End Get
            Set(value As Single())
                If value Is Nothing Then Throw New ArgumentNullException("value")
                ' Only an array of exactly 11 elements is accepted; a 10-element array, for
                ' example, throws. The stored length therefore never changes.
                If (Me.m_eMasse.Length <> value.Length) Then Throw New ArgumentOutOfRangeException("value")
                Array.Copy(value, Me.m_eMasse, value.Length)
            End Set
        End Property

        Property iBedienGruppe As Short

        Property iBedienBereich As Short

        Property iPtrPanzer As Short

        Property iLieferArtPanzer As Short


#Region "Interface ITransformable"

        Public ReadOnly Property Version As Integer Implements ITransformable.Version
            Get
                Return s_Version
            End Get
        End Property

        ''' <summary>
        ''' The array is read in the same position Serialize writes it, after iIdR.
        ''' </summary>
        Public Sub Deserialize(transformation As Byte()) Implements ITransformable.Deserialize
            Dim ar As New Framework.IO.ArchiveStream(transformation)
            Try
                Utility.Deserialize(ar, iUrNr)
                Utility.Deserialize(ar, iIdL)
                Utility.Deserialize(ar, iIdR)
                Utility.Deserialize(ar, Me.eMasse)
                Utility.Deserialize(ar, iBedienGruppe)
                Utility.Deserialize(ar, iBedienBereich)
                Utility.Deserialize(ar, iPtrPanzer)
                Utility.Deserialize(ar, iLieferArtPanzer)
            Finally
                ar.Flush()
                ar.Close()
            End Try
        End Sub

        ''' <summary>
        ''' Built through New, so the copy has its own 11-element array. Array.Copy then overwrites
        ''' its elements instead of sharing the source array.
        ''' </summary>
        Public Function Clone() As RolladenBereichKopie Implements ISimpleCloneable(Of RolladenBereichKopie).Clone
            Dim returnValue As New RolladenBereichKopie

            returnValue.iUrNr = Me.iUrNr
            returnValue.iIdL = Me.iIdL
            returnValue.iIdR = Me.iIdR
            Array.Copy(Me.eMasse, returnValue.eMasse, Me.eMasse.Length)
            returnValue.iBedienGruppe = Me.iBedienGruppe
            returnValue.iBedienBereich = Me.iBedienBereich
            returnValue.iPtrPanzer = Me.iPtrPanzer
            returnValue.iLieferArtPanzer = Me.iLieferArtPanzer

            Return returnValue
        End Function

        ''' <summary>
        ''' The total must match what Serialize writes, because Serialize sizes its stream from it.
        ''' </summary>
        Public Function SizeOf() As Integer Implements ITransformable.SizeOf
            Dim iSize As Integer = 0
            iSize += Utility.SizeOf(Me.iUrNr)
            iSize += Utility.SizeOf(Me.iIdL)
            iSize += Utility.SizeOf(Me.iIdR)
            iSize += Utility.SizeOf(Me.eMasse)
            iSize += Utility.SizeOf(Me.iBedienGruppe)
            iSize += Utility.SizeOf(Me.iBedienBereich)
            iSize += Utility.SizeOf(Me.iPtrPanzer)
            iSize += Utility.SizeOf(Me.iLieferArtPanzer)
            Return iSize
        End Function

        Public Function Serialize() As Byte() Implements ITransformable.Serialize
            Dim returnValue As Byte() = Nothing

            Dim ar As New Framework.IO.ArchiveStream(Me.SizeOf)
            Try
                ar.WriteBytes(Utility.Serialize(Me.iUrNr))
                ar.WriteBytes(Utility.Serialize(Me.iIdL))
                ar.WriteBytes(Utility.Serialize(Me.iIdR))
                ' Written in the same position Deserialize reads it, between iIdR and
                ' iBedienGruppe.
                ar.WriteBytes(Utility.Serialize(Me.eMasse))
                ar.WriteBytes(Utility.Serialize(Me.iBedienGruppe))
                ar.WriteBytes(Utility.Serialize(Me.iBedienBereich))
                ar.WriteBytes(Utility.Serialize(Me.iPtrPanzer))
                ar.WriteBytes(Utility.Serialize(Me.iLieferArtPanzer))
                ' Taken while the stream is still open; the Finally closes it afterwards.
                returnValue = ar.ToArray
            Finally
                ar.Flush()
                ar.Close()
            End Try

            Return returnValue
        End Function

#End Region

    End Class

End Namespace
