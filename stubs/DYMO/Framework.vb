' STAND-IN for the DYMO Label Framework SDK and a DYMO LabelWriter printer, which are a device
' and its driver that cannot be had here. It holds only the members LanroZa calls. Open reads the
' object names of a .label file (XML); Print writes the label as printed, one line a label, to
' LabelWriter.txt in the folder named by the appSetting "DYMO.OutputFolder" (default: the
' program's folder).

Public Interface IPrinter
    ReadOnly Property Name As String
End Interface

Public Interface ILabelWriterPrinter
    Inherits IPrinter
End Interface

Public Interface ILabel
    ReadOnly Property ObjectNames As String()
    Sub SetObjectText(ByVal objectName As String, ByVal text As String)
    Sub Print(ByVal printer As IPrinter)
End Interface

Public Class Framework
    Public Shared Function Open(ByVal fileName As String) As ILabel
        Return New LabelFile(fileName)
    End Function

    Public Shared Function GetPrinters() As Printers
        Dim list As New Printers
        list.Add(New LabelWriterPrinter)
        Return list
    End Function
End Class

Public Class Printers
    Inherits System.Collections.ObjectModel.KeyedCollection(Of String, IPrinter)
    Protected Overrides Function GetKeyForItem(ByVal item As IPrinter) As String
        Return item.Name
    End Function
End Class

Friend Class LabelWriterPrinter
    Implements ILabelWriterPrinter
    Public ReadOnly Property Name As String Implements IPrinter.Name
        Get
            Return "DYMO LabelWriter 450 (stand-in)"
        End Get
    End Property
End Class

Friend Class LabelFile
    Implements ILabel
    Private ReadOnly mNames As New List(Of String)
    Private ReadOnly mTexts As New Dictionary(Of String, String)

    Public Sub New(ByVal fileName As String)
        Dim doc As New System.Xml.XmlDocument
        doc.Load(fileName)
        For Each node As System.Xml.XmlNode In doc.SelectNodes("//ObjectInfo/*/Name")
            mNames.Add(node.InnerText)
            mTexts(node.InnerText) = ""
        Next
    End Sub

    Public ReadOnly Property ObjectNames As String() Implements ILabel.ObjectNames
        Get
            Return mNames.ToArray()
        End Get
    End Property

    Public Sub SetObjectText(ByVal objectName As String, ByVal text As String) Implements ILabel.SetObjectText
        If Not mTexts.ContainsKey(objectName) Then Throw New ArgumentException("No object named " & objectName)
        mTexts(objectName) = text
    End Sub

    Public Sub Print(ByVal printer As IPrinter) Implements ILabel.Print
        Dim folder As String = System.Configuration.ConfigurationManager.AppSettings("DYMO.OutputFolder")
        If String.IsNullOrEmpty(folder) Then folder = AppDomain.CurrentDomain.BaseDirectory
        IO.Directory.CreateDirectory(folder)
        Dim parts As New List(Of String)
        For Each name As String In mNames
            parts.Add(name & "=" & mTexts(name))
        Next
        IO.File.AppendAllText(IO.Path.Combine(folder, "LabelWriter.txt"), printer.Name & ": " & String.Join(vbTab, parts) & vbLf)
    End Sub
End Class
