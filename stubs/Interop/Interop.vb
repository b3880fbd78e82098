' Stand-in for the mind-map host's object model (namespace Mindjet.MindManager.Interop), written
' from the add-in's calls: only the types and members that it uses, plus the few that the host
' stand-in needs to play the host. Everything is kept in memory; Document.Save writes the map to its
' file as XML and Document.Open reads it back.
Imports System.Collections.Generic
Imports System.IO
Imports System.Xml

Namespace Mindjet.MindManager.Interop

    Public Enum MmEventTime
        mmEventTimeBefore = 1
        mmEventTimeAfter = 2
    End Enum

    Public Enum MmDocumentObjectType
        mmDocumentObjectTypeTopic = 1
    End Enum

    Public Enum MmDocumentType
        mmDocumentTypeMap = 1
        mmDocumentTypeMapTemplate = 2
    End Enum

    Public Class Application
        Public ReadOnly Property Options As New Options
        Public ReadOnly Property Events As New Events
        Public ReadOnly Property ControlStripTypeRegistry As New ControlStripTypeRegistry
        Public ReadOnly Property TaskPanes As New List(Of TaskPane)
        Public Property ActiveDocument As Document
        ''' <summary>
        ''' Version and MindManagerLanguage are fixed values in this stub, whereas the host's
        ''' Application reports those of the running MindManager.
        ''' </summary>
        Public Property Version As String = "15.0.1"
        Public Property MindManagerLanguage As String = "ENU"

        ''' <summary>
        ''' Makes a pane that holds content (a control of the add-in's); the host shows it.
        ''' </summary>
        Public Function AddTaskPane(ByVal content As Object, ByVal title As String) As TaskPane
            Dim pane As New TaskPane With {.Content = content, .Title = title}
            TaskPanes.Add(pane)
            Return pane
        End Function
    End Class

    Public Class Options
        Public Property UserName As String = ""
        Public Property UserEmail As String = ""
    End Class

    Public Class ExternalDocument
        Public Property IsExternal As Boolean = False
    End Class

    Public Class Document
        ''' <summary>The document event flag that a change of selection raises.</summary>
        Public Const SelectionChangedFlag As Integer = 2048

        Private ReadOnly _app As Application
        Public ReadOnly Property CentralTopic As Topic
        Public ReadOnly Property Selection As New Selection
        Public ReadOnly Property ExternalDocument As New ExternalDocument
        Public ReadOnly Property Type As MmDocumentType = MmDocumentType.mmDocumentTypeMap
        Public ReadOnly Property IsValid As Boolean = True
        ''' <summary>The map's file, or its Name while it has none.</summary>
        Public Property FullName As String
        Public Property Name As String
        ''' <summary>Asked for a file by Save when the map has none; Nothing or "" saves nothing.</summary>
        Public Property AskFileName As Func(Of String)

        Public Sub New(ByVal app As Application, ByVal centralText As String)
            _app = app
            Name = "Map1"
            FullName = Name
            CentralTopic = New Topic(Me, centralText)
        End Sub

        Public Shared Function Open(ByVal app As Application, ByVal file As String) As Document
            Dim xml As New XmlDocument
            xml.Load(file)
            Dim root As XmlElement = xml.DocumentElement("Topic")
            Dim doc As New Document(app, root.GetAttribute("Text"))
            doc.SetFile(file)
            doc.CentralTopic.Load(root)
            Return doc
        End Function

        Public Sub Save()
            If FullName = Name Then
                Dim file As String = If(AskFileName Is Nothing, Nothing, AskFileName.Invoke())
                If String.IsNullOrEmpty(file) Then Exit Sub
                SetFile(file)
            End If
            Dim xml As New XmlDocument
            ' Save writes a bare XML tree of this stub's own shape (Map, Topic, Strip,
            ' Attachment), not the host's .mmap package, so a map saved here can be read back only
            ' by this stub's Open.
            xml.AppendChild(xml.CreateElement("Map")).AppendChild(CentralTopic.ToXml(xml))
            xml.Save(FullName)
        End Sub

        Private Sub SetFile(ByVal file As String)
            FullName = Path.GetFullPath(file)
            Name = Path.GetFileName(file)
        End Sub

        ''' <summary>
        ''' Selects a topic (Nothing for none) and raises the selection event.
        ''' </summary>
        Public Sub SelectTopic(ByVal t As Topic)
            Selection.PrimaryObject = t
            _app.Events.Raise(SelectionChangedFlag, MmEventTime.mmEventTimeAfter, Me)
        End Sub
    End Class

    Public Class Selection
        Public Property PrimaryObject As DocumentObject

        Public ReadOnly Property PrimaryTopic As Topic
            Get
                Return TryCast(PrimaryObject, Topic)
            End Get
        End Property

        Public ReadOnly Property IsEmpty As Boolean
            Get
                Return PrimaryObject Is Nothing
            End Get
        End Property
    End Class

    Public MustInherit Class DocumentObject
        Public MustOverride ReadOnly Property Type As MmDocumentObjectType
    End Class

    Public Class Topic
        Inherits DocumentObject

        Public ReadOnly Property Document As Document
        Public Property Text As String
        Public ReadOnly Property SubTopics As New List(Of Topic)
        Public ReadOnly Property Attachments As New Attachments
        Public ReadOnly Property ControlStripTypes As New List(Of String)
        ''' <summary>Nothing while the topic has no hyperlink.</summary>
        Public Property Hyperlink As Hyperlink

        Public Sub New(ByVal doc As Document, ByVal text As String)
            Document = doc
            Me.Text = text
        End Sub

        Public Overrides ReadOnly Property Type As MmDocumentObjectType
            Get
                Return MmDocumentObjectType.mmDocumentObjectTypeTopic
            End Get
        End Property

        Public ReadOnly Property HasHyperlink As Boolean
            Get
                Return Hyperlink IsNot Nothing
            End Get
        End Property

        Public Function CreateHyperlink(ByVal address As String) As Hyperlink
            Hyperlink = New Hyperlink(Me, address)
            Return Hyperlink
        End Function

        Public Function AddSubTopic(ByVal text As String) As Topic
            Dim t As New Topic(Document, text)
            SubTopics.Add(t)
            Return t
        End Function

        Public Function ContainsControlStripType(ByVal name As String) As Boolean
            Return ControlStripTypes.Contains(name)
        End Function

        Public Sub AddControlStripType(ByVal name As String)
            If Not ContainsControlStripType(name) Then ControlStripTypes.Add(name)
        End Sub

        Public Sub RemoveControlStripType(ByVal name As String)
            ControlStripTypes.Remove(name)
        End Sub

        Friend Function ToXml(ByVal xml As XmlDocument) As XmlElement
            Dim e As XmlElement = xml.CreateElement("Topic")
            e.SetAttribute("Text", Text)
            If HasHyperlink Then e.SetAttribute("Hyperlink", Hyperlink.Address)
            For Each s As String In ControlStripTypes
                e.AppendChild(xml.CreateElement("Strip")).InnerText = s
            Next
            For Each a As String In Attachments
                e.AppendChild(xml.CreateElement("Attachment")).InnerText = a
            Next
            For Each t As Topic In SubTopics
                e.AppendChild(t.ToXml(xml))
            Next
            Return e
        End Function

        Friend Sub Load(ByVal e As XmlElement)
            If e.HasAttribute("Hyperlink") Then CreateHyperlink(e.GetAttribute("Hyperlink"))
            For Each c As XmlElement In e.ChildNodes
                Select Case c.Name
                    Case "Strip" : ControlStripTypes.Add(c.InnerText)
                    Case "Attachment" : Attachments.Add(c.InnerText)
                    Case "Topic" : AddSubTopic(c.GetAttribute("Text")).Load(c)
                End Select
            Next
        End Sub
    End Class

    ''' <summary>The files attached to a topic.</summary>
    Public Class Attachments
        Inherits List(Of String)
    End Class

    Public Class Hyperlink
        Private ReadOnly _topic As Topic
        Private _absolute As Boolean
        Public Property Address As String

        Friend Sub New(ByVal t As Topic, ByVal address As String)
            _topic = t
            Me.Address = address
        End Sub

        Private ReadOnly Property IsUrl As Boolean
            Get
                Return Address.Contains("://") OrElse Address.StartsWith("mailto:")
            End Get
        End Property

        ''' <summary>
        ''' Setting it makes a file address absolute, against the map's folder (the current folder
        ''' while the map has no file).
        ''' </summary>
        Public Property Absolute As Boolean
            Get
                Return _absolute
            End Get
            Set(ByVal value As Boolean)
                _absolute = value
                If value AndAlso Not IsUrl Then
                    Dim doc As Document = _topic.Document
                    Dim folder As String = If(doc.FullName = doc.Name, Directory.GetCurrentDirectory(), Path.GetDirectoryName(doc.FullName))
                    Address = Path.GetFullPath(Path.Combine(folder, Address))
                End If
            End Set
        End Property

        ''' <summary>True for a web address or a file or folder that exists.</summary>
        Public ReadOnly Property IsValid As Boolean
            Get
                Return IsUrl OrElse File.Exists(Address) OrElse Directory.Exists(Address)
            End Get
        End Property

        Public Sub Delete()
            If _topic.Hyperlink Is Me Then _topic.Hyperlink = Nothing
        End Sub
    End Class

    Public Class Events
        Private ReadOnly _events As New List(Of [Event])

        ''' <summary>
        ''' The filter argument is ignored in this stub. Every event registered here fires for any
        ''' source passed to Raise whose flag and time match.
        ''' </summary>
        Public Function AddDocumentEvent(ByVal eventFlags As Integer, ByVal before As Boolean, ByVal after As Boolean, ByVal filter As Object) As [Event]
            Dim e As New [Event](eventFlags, before, after)
            _events.Add(e)
            Return e
        End Function

        ''' <summary>Fires every enabled event that listens for this flag at this time.</summary>
        Public Sub Raise(ByVal eventFlag As Integer, ByVal time As MmEventTime, ByVal source As Object)
            For Each e As [Event] In _events.ToArray()
                e.Raise(eventFlag, time, source)
            Next
        End Sub
    End Class

    Public Class [Event]
        Private ReadOnly _flags As Integer
        Private ReadOnly _before As Boolean
        Private ReadOnly _after As Boolean
        Public Property Enabled As Boolean = True
        Public Event Fire(ByVal eventFlag As Integer, ByVal time As MmEventTime, ByVal pSource As Object, ByRef pExtra As Object)

        Friend Sub New(ByVal flags As Integer, ByVal before As Boolean, ByVal after As Boolean)
            _flags = flags
            _before = before
            _after = after
        End Sub

        Friend Sub Raise(ByVal eventFlag As Integer, ByVal time As MmEventTime, ByVal source As Object)
            Dim atTime As Boolean = If(time = MmEventTime.mmEventTimeBefore, _before, _after)
            If Enabled AndAlso atTime AndAlso (_flags And eventFlag) <> 0 Then
                RaiseEvent Fire(eventFlag, time, source, Nothing)
            End If
        End Sub
    End Class

    Public Class ControlStripTypeRegistry
        Public ReadOnly Property Types As New Dictionary(Of String, ControlStripType)

        Public Function RegisterControlStripType(ByVal name As String) As ControlStripType
            Dim t As New ControlStripType With {.Name = name}
            Types(name) = t
            Return t
        End Function

        Public Sub UnRegisterControlStripType(ByVal name As String)
            Types.Remove(name)
        End Sub
    End Class

    Public Class ControlStripType
        Public Property Name As String
        Public ReadOnly Property Command As New Command
    End Class

    Public Class Command
        Public Event Click()
        Public Event UpdateState(ByRef pEnabled As Boolean, ByRef pChecked As Boolean)

        Public Sub DoClick()
            RaiseEvent Click()
        End Sub

        ''' <summary>Asks the command whether it is enabled.</summary>
        Public Function IsEnabled() As Boolean
            Dim enabled, checked As Boolean
            RaiseEvent UpdateState(enabled, checked)
            Return enabled
        End Function
    End Class

    Public Class TaskPane
        Public Property Content As Object
        Public Property Title As String
        Public Property TabVisible As Boolean = True
        ''' <summary>Raised when Visible changes, so that the host shows or hides the pane.</summary>
        Public Event VisibleChanged As EventHandler
        Private _visible As Boolean

        Public Property Visible As Boolean
            Get
                Return _visible
            End Get
            Set(ByVal value As Boolean)
                _visible = value
                RaiseEvent VisibleChanged(Me, EventArgs.Empty)
            End Set
        End Property

        Public Sub Activate()
            Visible = True
        End Sub
    End Class

End Namespace
