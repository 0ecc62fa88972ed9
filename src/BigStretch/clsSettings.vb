' Loads reminder settings from an XML file at a given path, exposes them through read/write
' properties, and writes them back to that same path with Save. The constructor reads six child
' elements of the root in a fixed order, and Save writes them in that same order, so the two must
' be changed together. If the file is missing, LoadedOK returns False and the fields keep their
' defaults (0 or Nothing); Save will still create the file.
Imports System.IO
Imports System.Xml

Namespace BigStretch
Public Class clsSettings
    Private m_freq As Integer
    Private m_custon As String
    Private m_custmessage As String
    ''' <summary>
    ''' Starts True and is cleared only when the file is missing; a malformed file throws out of the
    ''' constructor instead.
    ''' </summary>
    Private m_loadsuccess As Boolean = True
    Private m_file_location As String
    Private m_intrusiveon As String
    Private m_microbreakon As String
    Private m_microbreaktime As Integer

    Public Sub New(ByVal xmlplace As String)
        m_file_location = xmlplace
        If File.Exists(xmlplace) Then
            Dim xmlsettings As New XmlTextReader(xmlplace)
            xmlsettings.DtdProcessing = DtdProcessing.Prohibit

            While Not xmlsettings.EOF

                ' IsStartElement skips the declaration and comments to reach the root, and Read
                ' then steps inside it. On the next pass the reader sits on the root's end tag, so
                ' the loop exits.
                If xmlsettings.IsStartElement Then
                    xmlsettings.Read()

                    ' ReadElementString needs each named element in exactly this order; a missing
                    ' or reordered one throws. The text is converted implicitly, so "20" becomes
                    ' 20, while non-numeric text throws.
                    m_freq = xmlsettings.ReadElementString("frequency")
                    m_custon = xmlsettings.ReadElementString("customon")
                    m_custmessage = xmlsettings.ReadElementString("custommessage")
                    m_intrusiveon = xmlsettings.ReadElementString("intrusiveon")
                    m_microbreakon = xmlsettings.ReadElementString("microbreakon")
                    m_microbreaktime = xmlsettings.ReadElementString("microbreaktime")

                Else
                    Exit While
                End If

            End While
            xmlsettings.Close()
        Else
            m_loadsuccess = False
        End If
    End Sub
    Public ReadOnly Property LoadedOK()
        Get
            Return m_loadsuccess
        End Get
    End Property

    ''' <summary>
    ''' These properties have no declared type, so they are Object; setting a value that cannot
    ''' convert to Integer fails here.
    ''' </summary>
    Public Property Frequency()
        Get
            Return m_freq
        End Get
        Set(ByVal Value)
            m_freq = Value
        End Set
    End Property

    Public Property CustomOn()
        Get
            Return m_custon
        End Get
        Set(ByVal Value)
            m_custon = Value
        End Set
    End Property

    Public Property CustomMessage()
        Get
            Return m_custmessage
        End Get
        Set(ByVal Value)
            m_custmessage = Value
        End Set
    End Property

    Public Property IntrusiveOn()
        Get
            Return m_intrusiveon
        End Get
        Set(ByVal Value)
            m_intrusiveon = Value
        End Set
    End Property

    Public Property MicroBreakOn()
        Get
            Return m_microbreakon
        End Get
        Set(ByVal Value)
            m_microbreakon = Value
        End Set
    End Property

    Public Property MicroBreakTime()
        Get
            Return m_microbreaktime
        End Get
        Set(ByVal Value)
            m_microbreaktime = Value
        End Set
    End Property


    Public Sub Save()
        Dim settings As New XmlWriterSettings
        settings.Indent = True
        settings.NewLineOnAttributes = True


        ' Create overwrites any existing file at the stored path, and Using flushes and closes it.
        Using xmlsettings As Xml.XmlWriter = Xml.XmlWriter.Create(m_file_location, settings)
            xmlsettings.WriteComment("http://www.stretchapp.example/bigstretch")
            xmlsettings.WriteStartElement("settings")

            ' The Integer is converted to text implicitly, so 20 is written as "20".
            xmlsettings.WriteElementString("frequency", m_freq)
            xmlsettings.WriteElementString("customon", m_custon)
            xmlsettings.WriteElementString("custommessage", m_custmessage)
            xmlsettings.WriteElementString("intrusiveon", m_intrusiveon)
            xmlsettings.WriteElementString("microbreakon", m_microbreakon)
            xmlsettings.WriteElementString("microbreaktime", m_microbreaktime)

            xmlsettings.WriteEndElement()
        End Using
    End Sub

End Class
End Namespace
