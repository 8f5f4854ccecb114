' Holds price parameters as eleven Single and five Short values, and converts them to and from
' bytes. Serialize writes all sixteen in declaration order, and Deserialize reads them in the same
' order. SizeOf sums the sizes of the same list. These three lists must stay aligned, or every
' value after a mismatch is read into the wrong field. TWienerDaten embeds one instance and
' streams it through these methods. Clone copies every field, and since all of them are value
' types the copy is fully independent.
Imports Telbetra.Construction.IO
Imports Telbetra.Construction.Text
Imports Telbetra.Framework.IO

Namespace Types

    ''' <summary>
    ''' The order of the fields in the source mirrors the stream order. A new field has to be added
    ''' at the same position in Serialize, Deserialize, SizeOf and Clone together.
    ''' </summary>
    Public NotInheritable Class TWienerPreisDaten : Implements ISimpleCloneable(Of TWienerPreisDaten), ITransformable
        'Klassenvariablen ------------------------------------------------------------------------------------------

#Region " m_eMindPreisFeld As Single "

        ''' <summary>
        ''' All fields start at zero, which is what a default-constructed instance serializes.
        ''' </summary>
        Private m_eMindPreisFeld As Single

        Public Property eMindPreisFeld() As Single
            Get
                Return m_eMindPreisFeld
            End Get
            Set(ByVal value As Single)
                m_eMindPreisFeld = value
            End Set
        End Property

#End Region

#Region " m_iMindFelder As Short "

        ''' <summary>
        ''' Only this Short and the last four fields are Short; it is written second, between the
        ''' first two Single values.
        ''' </summary>
        Private m_iMindFelder As Short

        Public Property iMindFelder() As Short
            Get
                Return m_iMindFelder
            End Get
            Set(ByVal value As Short)
                m_iMindFelder = value
            End Set
        End Property

#End Region

#Region " m_ePreisFeld As Single "

        Private m_ePreisFeld As Single

        Public Property ePreisFeld() As Single
            Get
                Return m_ePreisFeld
            End Get
            Set(ByVal value As Single)
                m_ePreisFeld = value
            End Set
        End Property

#End Region

#Region " m_ePreisLfm As Single "

        Private m_ePreisLfm As Single

        Public Property ePreisLfm() As Single
            Get
                Return m_ePreisLfm
            End Get
            Set(ByVal value As Single)
                m_ePreisLfm = value
            End Set
        End Property

#End Region

#Region " m_eMindMassLfm As Single "

        Private m_eMindMassLfm As Single

        Public Property eMindMassLfm() As Single
            Get
                Return m_eMindMassLfm
            End Get
            Set(ByVal value As Single)
                m_eMindMassLfm = value
            End Set
        End Property

#End Region

#Region " m_eAufprAnsG As Single "

        Private m_eAufprAnsG As Single

        Public Property eAufprAnsG() As Single
            Get
                Return m_eAufprAnsG
            End Get
            Set(ByVal value As Single)
                m_eAufprAnsG = value
            End Set
        End Property

#End Region

#Region " m_eAufprAnsS As Single "

        Private m_eAufprAnsS As Single

        Public Property eAufprAnsS() As Single
            Get
                Return m_eAufprAnsS
            End Get
            Set(ByVal value As Single)
                m_eAufprAnsS = value
            End Set
        End Property

#End Region

#Region " m_eAufprAnsR As Single "

        Private m_eAufprAnsR As Single

        Public Property eAufprAnsR() As Single
            Get
                Return m_eAufprAnsR
            End Get
            Set(ByVal value As Single)
                m_eAufprAnsR = value
            End Set
        End Property

#End Region

#Region " m_eSprKrPreis90 As Single "

        ''' <summary>
        ''' eSprKrPreis90 and eSprKrPreis are separate fields written next to each other. Swapping
        ''' their order in only one method would exchange their values on a round trip.
        ''' </summary>
        Private m_eSprKrPreis90 As Single

        Public Property eSprKrPreis90() As Single
            Get
                Return m_eSprKrPreis90
            End Get
            Set(ByVal value As Single)
                m_eSprKrPreis90 = value
            End Set
        End Property

#End Region

#Region " m_eSprKrPreis As Single "

        Private m_eSprKrPreis As Single

        Public Property eSprKrPreis() As Single
            Get
                Return m_eSprKrPreis
            End Get
            Set(ByVal value As Single)
                m_eSprKrPreis = value
            End Set
        End Property

#End Region

#Region " m_eSprTPreis90 As Single "

        Private m_eSprTPreis90 As Single

        Public Property eSprTPreis90() As Single
            Get
                Return m_eSprTPreis90
            End Get
            Set(ByVal value As Single)
                m_eSprTPreis90 = value
            End Set
        End Property

#End Region

#Region " m_eSprTPreis As Single "

        Private m_eSprTPreis As Single

        Public Property eSprTPreis() As Single
            Get
                Return m_eSprTPreis
            End Get
            Set(ByVal value As Single)
                m_eSprTPreis = value
            End Set
        End Property

#End Region

#Region " m_iKalkbasis As Short "

        Private m_iKalkbasis As Short

        Public Property iKalkbasis() As Short
            Get
                Return m_iKalkbasis
            End Get
            Set(ByVal value As Short)
                m_iKalkbasis = value
            End Set
        End Property

#End Region

#Region " m_bGlasrabatt As Short "

        ''' <summary>
        ''' The b-prefixed fields are Short, not Boolean, so they are stored, cloned and streamed as
        ''' Short values across the full Short range.
        ''' </summary>
        Private m_bGlasrabatt As Short

        Public Property bGlasrabatt() As Short
            Get
                Return m_bGlasrabatt
            End Get
            Set(ByVal value As Short)
                m_bGlasrabatt = value
            End Set
        End Property

#End Region

#Region " m_bMinLaengeSpr As Short "

        Private m_bMinLaengeSpr As Short

        Public Property bMinLaengeSpr() As Short
            Get
                Return m_bMinLaengeSpr
            End Get
            Set(ByVal value As Short)
                m_bMinLaengeSpr = value
            End Set
        End Property

#End Region

#Region " m_bRundenSpr As Short "

        Private m_bRundenSpr As Short

        Public Property bRundenSpr() As Short
            Get
                Return m_bRundenSpr
            End Get
            Set(ByVal value As Short)
                m_bRundenSpr = value
            End Set
        End Property

#End Region

#Region " Constructors "

        Public Sub New()
            ' Nothing to do here
        End Sub

        ''' <summary>
        ''' Fills the instance from bytes made by Serialize of this same layout. An array written
        ''' with a different field order would put its bytes into the wrong fields.
        ''' </summary>
        Public Sub New(ByVal transformation As Byte())
            MyBase.New()

            Deserialize(transformation)
        End Sub

#End Region

#Region " ITransformable Members "

        Const s_Version As Integer = 1

        ''' <summary>
        ''' Reports the constant 1; neither Serialize nor Deserialize writes or checks it in the
        ''' byte stream, so every array is read with this one layout.
        ''' </summary>
        Public ReadOnly Property Version As Integer Implements ITransformable.Version
            Get
                Return TWienerPreisDaten.s_Version
            End Get
        End Property

        Public Sub Deserialize(transformation As Byte()) Implements ITransformable.Deserialize

            Dim stream As New ArchiveStream(transformation)
            Try

                ' Reads start with the Single that Serialize writes first. Each call reads one
                ' field, in exactly the order of the writes.
                Utility.Deserialize(stream, eMindPreisFeld)
                Utility.Deserialize(stream, iMindFelder)
                Utility.Deserialize(stream, ePreisFeld)
                Utility.Deserialize(stream, ePreisLfm)
                Utility.Deserialize(stream, eMindMassLfm)
                Utility.Deserialize(stream, eAufprAnsG)
                Utility.Deserialize(stream, eAufprAnsS)
                Utility.Deserialize(stream, eAufprAnsR)
                ' The price pairs keep the same order as in Serialize: each value ending in 90
                ' comes before its partner without the suffix.
                Utility.Deserialize(stream, eSprKrPreis90)
                Utility.Deserialize(stream, eSprKrPreis)
                Utility.Deserialize(stream, eSprTPreis90)
                Utility.Deserialize(stream, eSprTPreis)
                ' The last four reads are the Short fields iKalkbasis through bRundenSpr, matching
                ' the final four writes.
                Utility.Deserialize(stream, iKalkbasis)
                Utility.Deserialize(stream, bGlasrabatt)
                Utility.Deserialize(stream, bMinLaengeSpr)
                Utility.Deserialize(stream, bRundenSpr)

            Finally

                ' This runs in Finally, so the stream is closed even when one of the sixteen reads
                ' throws.
                stream.Flush()
                stream.Close()
            End Try
        End Sub

        Public Function Clone() As TWienerPreisDaten Implements ISimpleCloneable(Of TWienerPreisDaten).Clone

            ' Every field is a Single or a Short, so this member-wise copy leaves no shared state
            ' between the clone and the source.
            Return New TWienerPreisDaten With { _
                .eMindPreisFeld = Me.eMindPreisFeld, _
                .iMindFelder = Me.iMindFelder, _
                .ePreisFeld = Me.ePreisFeld, _
                .ePreisLfm = Me.ePreisLfm, _
                .eMindMassLfm = Me.eMindMassLfm, _
                .eAufprAnsG = Me.eAufprAnsG, _
                .eAufprAnsS = Me.eAufprAnsS, _
                .eAufprAnsR = Me.eAufprAnsR, _
                .eSprKrPreis90 = Me.eSprKrPreis90, _
                .eSprKrPreis = Me.eSprKrPreis, _
                .eSprTPreis90 = Me.eSprTPreis90, _
                .eSprTPreis = Me.eSprTPreis, _
                .iKalkbasis = Me.iKalkbasis, _
                .bGlasrabatt = Me.bGlasrabatt, _
                .bMinLaengeSpr = Me.bMinLaengeSpr, _
                .bRundenSpr = Me.bRundenSpr _
            }
        End Function

        ''' <summary>
        ''' Totals the per-field sizes that Utility.SizeOf reports for the same sixteen fields. If
        ''' those are the CLR sizes, 4 bytes per Single and 2 per Short, the result is 11 × 4 + 5 ×
        ''' 2 = 54. Serialize uses this count when it creates its stream.
        ''' </summary>
        Public Function SizeOf() As Integer Implements ITransformable.SizeOf
            ' The leading and trailing zeros let each field term sit on its own line in the same
            ' "+" form.
            Return 0 _
                + Utility.SizeOf(eMindPreisFeld) _
                + Utility.SizeOf(iMindFelder) _
                + Utility.SizeOf(ePreisFeld) _
                + Utility.SizeOf(ePreisLfm) _
                + Utility.SizeOf(eMindMassLfm) _
                + Utility.SizeOf(eAufprAnsG) _
                + Utility.SizeOf(eAufprAnsS) _
                + Utility.SizeOf(eAufprAnsR) _
                + Utility.SizeOf(eSprKrPreis90) _
                + Utility.SizeOf(eSprKrPreis) _
                + Utility.SizeOf(eSprTPreis90) _
                + Utility.SizeOf(eSprTPreis) _
                + Utility.SizeOf(iKalkbasis) _
                + Utility.SizeOf(bGlasrabatt) _
                + Utility.SizeOf(bMinLaengeSpr) _
                + Utility.SizeOf(bRundenSpr) _
                + 0
        End Function

        Public Function Serialize() As Byte() Implements ITransformable.Serialize

            ' The stream is created with the count from SizeOf, so SizeOf must include every field
            ' written below.
            With New ArchiveStream(SizeOf)
                Dim retv As Byte() = Nothing
                Try

                    .WriteBytes(Utility.Serialize(eMindPreisFeld))
                    .WriteBytes(Utility.Serialize(iMindFelder))
                    .WriteBytes(Utility.Serialize(ePreisFeld))
                    .WriteBytes(Utility.Serialize(ePreisLfm))
                    .WriteBytes(Utility.Serialize(eMindMassLfm))
                    .WriteBytes(Utility.Serialize(eAufprAnsG))
                    .WriteBytes(Utility.Serialize(eAufprAnsS))
                    .WriteBytes(Utility.Serialize(eAufprAnsR))
                    .WriteBytes(Utility.Serialize(eSprKrPreis90))
                    .WriteBytes(Utility.Serialize(eSprKrPreis))
                    .WriteBytes(Utility.Serialize(eSprTPreis90))
                    .WriteBytes(Utility.Serialize(eSprTPreis))
                    ' From here the four remaining Short fields follow the Single values;
                    ' iMindFelder, the other Short, was written second.
                    .WriteBytes(Utility.Serialize(iKalkbasis))
                    .WriteBytes(Utility.Serialize(bGlasrabatt))
                    .WriteBytes(Utility.Serialize(bMinLaengeSpr))
                    .WriteBytes(Utility.Serialize(bRundenSpr))

                    ' The bytes are taken inside the Try, before Finally closes the stream.
                    retv = .ToArray
                Finally

                    .Flush()
                    .Close()
                End Try

                ' A failed write never reaches this Return; the exception leaves the method after
                ' Finally has closed the stream.
                Return retv
            End With
        End Function

#End Region

    End Class
End Namespace
