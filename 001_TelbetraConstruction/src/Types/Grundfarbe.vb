Imports Telbetra.Framework.IO

Namespace Types

    Public NotInheritable Class Grundfarbe
        Implements ISimpleCloneable(Of Grundfarbe)
        Implements ITransformable

        Public Sub New()
        End Sub

        Public Sub New(ByVal transformation() As Byte)
            Deserialize(transformation)
        End Sub

        Public Property iRot() As Int16
            Get
                Return m_iRot
            End Get
            Set(ByVal value As Int16)
                m_iRot = value
            End Set
        End Property

        Public Property iGruen() As Int16
            Get
                Return m_iGruen
            End Get
            Set(ByVal value As Int16)
                m_iGruen = value
            End Set
        End Property

        Public Property iBlau() As Int16
            Get
                Return m_iBlau
            End Get
            Set(ByVal value As Int16)
                m_iBlau = value
            End Set
        End Property

        Public Property lStandard() As System.Drawing.Color
            Get
                Return m_lStandard
            End Get
            Set(ByVal value As System.Drawing.Color)
                m_lStandard = value
            End Set
        End Property

        Public Property bStandard() As Boolean
            Get
                Return m_bStandard
            End Get
            Set(ByVal value As Boolean)
                m_bStandard = value
            End Set
        End Property

        ''' <summary>
        ''' Matches on iRot, iGruen and iBlau only; lStandard, bStandard and the other colour's
        ''' alpha play no part. Example: Color.FromArgb(128, 255, 0, 0) equals a record with iRot
        ''' 255, iGruen 0 and iBlau 0, even though its alpha is 128. Because Color channels are
        ''' bytes, a component below 0 or above 255 never matches.
        ''' </summary>
        Public Function EqualsColor(ByVal ptColorOther As System.Drawing.Color) As System.Boolean
            Dim retVal As Boolean

            ' VB And evaluates all three comparisons. Since none has side effects, this only costs
            ' the extra checks.
            If (ptColorOther.R = iRot And ptColorOther.G = iGruen And ptColorOther.B = iBlau) Then
                retVal = True
            Else
                retVal = False
            End If
            Return retVal

        End Function

        Public ReadOnly Property Version As Integer Implements ITransformable.Version
            Get
                Return s_Version
            End Get
        End Property

        ''' <summary>
        ''' The read order must equal the write order in Serialize: iRot, iGruen, iBlau, lStandard,
        ''' bStandard. Swapping two lines in only one of the two methods would silently put values
        ''' into the wrong properties.
        ''' </summary>
        Public Sub Deserialize(ByVal transformation() As Byte) Implements ITransformable.Deserialize
            Dim ms As New ArchiveStream(transformation)
            Try
                Utility.Deserialize(ms, iRot)
                Utility.Deserialize(ms, iGruen)
                Utility.Deserialize(ms, iBlau)
                Utility.Deserialize(ms, lStandard)
                Utility.Deserialize(ms, bStandard)
            Finally
                ms.Flush()
                ms.Close()
            End Try
        End Sub

        ''' <summary>
        ''' All five properties are value types, so the copy shares nothing with the original.
        ''' </summary>
        Public Function Clone() As Grundfarbe Implements ISimpleCloneable(Of Grundfarbe).Clone
            Dim tCloned As Grundfarbe

            tCloned = New Grundfarbe()
            tCloned.iRot = iRot
            tCloned.iGruen = iGruen
            tCloned.iBlau = iBlau
            tCloned.lStandard = lStandard
            tCloned.bStandard = bStandard
            Return tCloned

        End Function

        Public Function SizeOf() As Integer Implements ITransformable.SizeOf
            Dim size As Integer
            size = 0
            size += Utility.SizeOf(iRot)
            size += Utility.SizeOf(iGruen)
            size += Utility.SizeOf(iBlau)
            size += Utility.SizeOf(lStandard)
            size += Utility.SizeOf(bStandard)
            Return size

        End Function

        ''' <summary>
        ''' The stream is created with SizeOf() as its argument. A property added here must
        ''' therefore also be added to SizeOf and to Deserialize.
        ''' </summary>
        Public Function Serialize() As Byte() Implements ITransformable.Serialize
            Dim ms As New ArchiveStream(SizeOf())
            Dim ar() As Byte = Nothing
            Try
                ms.WriteBytes(Utility.Serialize(iRot))
                ms.WriteBytes(Utility.Serialize(iGruen))
                ms.WriteBytes(Utility.Serialize(iBlau))
                ms.WriteBytes(Utility.Serialize(lStandard))
                ms.WriteBytes(Utility.Serialize(bStandard))
                ar = ms.ToArray()
            Finally
                ms.Flush()
                ms.Close()
            End Try
            Return ar
        End Function

        Private Const s_Version As Integer = 1

        Private m_iRot As Int16
        Private m_iGruen As Int16
        Private m_iBlau As Int16
        Private m_lStandard As System.Drawing.Color
        Private m_bStandard As Boolean

    End Class

End Namespace
