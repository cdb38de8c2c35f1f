' Shows a preview form with a fixed name label and offers a helper that reads one appSettings
' value from the executable's config file.
Imports System.Xml

Public Class frmPreview

  Public Sub New()
    MyBase.New()

    'This call is required by the Windows Form Designer.
    InitializeComponent()

    'Add any initialization after the InitializeComponent() call

  End Sub

  Private Sub frmPreview_Load(ByVal sender As Object, ByVal e As System.EventArgs) Handles MyBase.Load

    lblName.Text = "Baby Screen Saver"

  End Sub

  ''' <summary>
  ''' Reloads the file on each call; a missing file or key returns an empty string instead of
  ''' throwing.
  ''' </summary>
  Friend Function GetConfigSetting(ByVal strKey As String) As String

    Try
      Dim strThisPath As String = Application.ExecutablePath()
      Dim strPath As String = Strings.Left(strThisPath, strThisPath.LastIndexOf(IO.Path.DirectorySeparatorChar))
      Dim objXML As New System.Xml.XmlDocument
      objXML.Load(strPath.TrimEnd("\"c) & "\BabyScreenSaver.exe.config")
      Return objXML.SelectSingleNode("/configuration/appSettings/add[@key='" & strKey & "']/@value").Value
    Catch
      Return ""
    End Try

  End Function

End Class
