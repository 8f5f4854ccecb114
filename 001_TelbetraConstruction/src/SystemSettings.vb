' Holds process-wide path and mandator settings as a Singleton, filled in by Load when the
' singleton's Create event is raised. Load reads the data paths of the K2D connection for the
' current mandator, derives the temp path from the application temp directory and picks the
' default mandator. The path setters are private and reject Nothing, so these values start empty
' and come only from Load. TempPathVoucher builds on TempPath and is therefore meaningful only
' after Load has run.
Imports System.IO
Imports System.Text.RegularExpressions
Imports System.Windows.Forms
Imports Telbetra.Framework
Imports Telbetra.Framework.ApplicationServices
Imports Telbetra.Framework.ApplicationServices.Configuration

Public Class SystemSettings
  Inherits Singleton(Of SystemSettings)

  Private Sub New()
    MyBase.New()
    ' Load is not called directly; it runs when the base class raises Create.
    AddHandler Singleton(Of SystemSettings).Create, AddressOf Load
  End Sub

  Private m_DataPath As String = String.Empty
  Public Property DataPath() As String
    Get
      Return Me.m_DataPath
    End Get
    Private Set(value As String)
      If (value Is Nothing) Then
        Throw New ArgumentNullException(NameOf(value))
      End If

      Me.m_DataPath = value
    End Set
  End Property
  Private m_StdPath As String = String.Empty
  Public Property StdPath() As String
    Get
      Return m_StdPath
    End Get
    Private Set(value As String)
      If (value Is Nothing) Then
        Throw New ArgumentNullException(NameOf(value))
      End If

      m_StdPath = value
    End Set
  End Property
  Private m_TempPath As String = String.Empty
  Public Property TempPath() As String
    Get
      Return m_TempPath
    End Get
    Private Set(value As String)
      If (value Is Nothing) Then
        Throw New ArgumentNullException(NameOf(value))
      End If

      m_TempPath = value
    End Set
  End Property
  Private m_TempPathVoucher As String = String.Empty
  Public ReadOnly Property TempPathVoucher() As String
    Get
      ' The value is cached once it is non-empty, so later changes to TempPath or to the voucher
      ' ending are not picked up. With no ending it is simply TempPath; otherwise the ending is
      ' added as a subfolder with a trailing backslash.
      If String.IsNullOrEmpty(m_TempPathVoucher) Then
        If String.IsNullOrEmpty(Publicg.gtDaten67.sBelegEndung) Then
          m_TempPathVoucher = TempPath
        Else
          m_TempPathVoucher = Path.Combine(TempPath, Publicg.gtDaten67.sBelegEndung) & "\"
        End If
      End If
      Return m_TempPathVoucher
    End Get
  End Property
  Private m_DefaultMandant As String = String.Empty
  Public Property DefaultMandant As String
    Get
      Return m_DefaultMandant
    End Get
    Private Set(value As String)
      If (value Is Nothing) Then
        Throw New ArgumentNullException(NameOf(value))
      End If

      m_DefaultMandant = value
    End Set
  End Property
  Private m_ParentWindowHandle As IWin32Window
  Public Property ParentWindowHandle() As IWin32Window
    Get
      Return Me.m_ParentWindowHandle
    End Get
    Set(value As IWin32Window)
      Me.m_ParentWindowHandle = value
    End Set
  End Property

  Private Sub Load(sender As Object, args As EventArgs)
    Dim dataSettings As IDataSettings = ApplicationProxy.Current.DataSettings
    Me.DataPath = Path.GetFullPath(dataSettings.GetConnection("K2D", Singleton(Of StartInfo).Instance.Mandator).DataPath.Resolve())
    Dim baseDataPath = Path.GetFullPath(dataSettings.GetConnection("K2D", Singleton(Of StartInfo).Instance.Mandator).BaseDataPath.Resolve())
    Me.StdPath = Path.Combine(baseDataPath, "STD" & "\")
    ' The appended backslash lets the final \\ of the pattern match the end of the directory.
    Dim applicationTempDirectory = String.Concat(Paths.GetDirectory(ApplicationDirectory.Temp), "\")
    ' Splits a path such as C:\Tmp\M1\CON\{abc}\ into Temp C:\Tmp, Mandator M1 and ProcessChain
    ' {abc}; the TempPath built below then becomes C:\Tmp\M1\K2D\{abc}\, with K2D in place of the
    ' CON segment.
    Dim regex = New Regex("(?<Temp>[\w\W]*)\\(?<Mandator>[\w\W][^\\]*)\\(?<ModuleKey>CON)\\(?<ProcessChain>\{[\w\W]*\})\\")
    Dim match = regex.Match(applicationTempDirectory)
    Dim temp As String = match.Groups("Temp").Value
    Dim mandator As String = match.Groups("Mandator").Value
    Dim moduleKey As String = "K2D"
    Dim processChain As String = match.Groups("ProcessChain").Value
    ' The first mandator flagged as default wins; if none is flagged, DefaultMandant stays empty.
    For Each mand In dataSettings.GetMandators()
      If mand.IsDefault Then
        Me.DefaultMandant = mand.Name
        Exit For
      End If
    Next

    ' If the regex did not match, all groups are empty and the result is just K2D\.
    Me.TempPath = String.Concat(Path.Combine(Path.Combine(Path.Combine(temp, mandator), moduleKey), processChain), "\")
  End Sub
End Class
