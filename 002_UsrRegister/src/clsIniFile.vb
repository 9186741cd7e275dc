' Writes, reads and edits a small XML settings file of database connection values, and keeps the
' values it reads in properties. IniFileCreate writes a System root with ten child elements in a
' fixed order. iniFileRead takes those children back by position, not by name, so the write order
' and the read order must stay aligned. IniUpdate replaces the text of one node chosen by an XPath
' expression. All three methods return False when any exception occurs, and the exception goes no
' further.
Imports System.Xml

Public Class clsIniFile
    Private m_Application_Initialize As Integer
    Private m_Access_Db_Path As String
    Private m_Access_Main_Db_Path As String
    Private m_DataBase_Type As Integer

    ''' <summary>
    ''' Lists the ten settings in the same order as the element positions 0 to 9 that IniFileCreate
    ''' writes and iniFileRead reads.
    ''' </summary>
    Enum Sys
        ServerName
        DataBase
        User
        Pass
        Mode
        Version
        DataBase_Type
        Access_Main_Db_Path
        Access_Db_Path
        Application_Initialize
    End Enum

    ''' <summary>
    ''' XmlWriter.Create with a path creates the file or overwrites an existing one. Optional
    ''' arguments left out are written as empty elements, or as "0" for the integers.
    ''' </summary>
    Public Function IniFileCreate(ByVal sServerName As String, ByVal sUser As String, ByVal sPass As String, _
        ByVal sMode As String, ByVal sPath As String, ByVal MainDb As String, _
        Optional ByVal Access_Main_DB_Path As String = "", Optional ByVal Access_Db_Path As String = "", Optional ByVal Application_Initialize As Integer = 0, Optional ByVal pDataBase_Type As Integer = 0) As Boolean

        Try

            IniFileCreate = False

            Dim settings As Xml.XmlWriterSettings = New Xml.XmlWriterSettings
            settings.Indent = True
            settings.IndentChars = ("    ")

            Using writer As Xml.XmlWriter = Xml.XmlWriter.Create(sPath, settings)

                writer.WriteStartElement("System")
                writer.WriteElementString("Server", sServerName)
                writer.WriteElementString("DataBase", "" & MainDb & "")
                writer.WriteElementString("User", sUser)
                writer.WriteElementString("Pass", sPass)
                writer.WriteElementString("Mode", sMode)
                ' The reader takes this sixth element by position, so its name is never matched
                ' there. An IniUpdate call for it would need this exact element name.
                writer.WriteElementString("Verstion", "1.1")
                ' The Integer is converted to its text, so 2 is written as "2".
                writer.WriteElementString("DataBase_Type", pDataBase_Type)
                writer.WriteElementString("Access_Main_DataBase_Path", Access_Main_DB_Path)
                writer.WriteElementString("Access_DataBase_Path", Access_Db_Path)
                writer.WriteElementString("Application_Initialize", Application_Initialize)

                writer.WriteEndElement()

                writer.Flush()
                writer.Close()

            End Using

            ' Reached only after the writer closed without error. A bad path or denied access
            ' throws earlier and leaves the result False.
            IniFileCreate = True

            settings = Nothing
        Catch ex As Exception
        End Try

    End Function
    ''' <summary>
    ''' NodeName is an XPath evaluated from the document node. "/System/Mode" selects the Mode
    ''' element, but a bare "Mode" matches only a root named Mode, which this file format does not
    ''' have.
    ''' </summary>
    Public Function IniUpdate(ByVal sNewValues As String, ByVal NodeName As String, ByVal sPath As String) As Boolean
        Try

            IniUpdate = False

            Dim doc As New XmlDocument
            doc.Load(sPath)

            Dim node As XmlNode = doc.SelectSingleNode(NodeName)

            ' If the node is missing, a message box is shown, the file is left as it is and the
            ' function returns False.
            If Not node Is Nothing Then node.InnerText = sNewValues _
            Else MsgBox("Couldn't find Bob.") : Exit Function

            ' Save rewrites the whole file from the loaded document.
            doc.Save(sPath)

            IniUpdate = True


        Catch ex As Exception
        End Try

    End Function

    ''' <summary>
    ''' Returns False without touching the properties when the file is missing. If the root element
    ''' is not System, the loop body never runs, yet the result is still True and the properties
    ''' keep their earlier values.
    ''' </summary>
    Public Function iniFileRead(ByVal sPath As String) As Boolean
        Dim iniXmlList As XmlNodeList
        Dim iniXmlNode As XmlNode

        Try

            iniFileRead = False

            If Not System.IO.File.Exists(sPath) Then Exit Function

            Dim doc As New XmlDocument
            doc.Load(sPath)

            iniXmlList = doc.SelectNodes("/System")

            For Each iniXmlNode In iniXmlList
                ' Positions count every child node, so an XML comment or an extra element placed
                ' earlier shifts all later reads. With fewer than ten children, Item returns
                ' Nothing and InnerText throws. The method then returns False, but the properties
                ' assigned before that point keep their new values.
                Server_Name = iniXmlNode.ChildNodes.Item(0).InnerText
                Main_DataBase = iniXmlNode.ChildNodes.Item(1).InnerText
                User_Name = iniXmlNode.ChildNodes.Item(2).InnerText
                Password = iniXmlNode.ChildNodes.Item(3).InnerText
                Mode = iniXmlNode.ChildNodes.Item(4).InnerText
                Version = iniXmlNode.ChildNodes.Item(5).InnerText
                ' Text values are converted implicitly to the Integer property types.
                ' Text that cannot be converted throws and ends the read.
                DataBase_Type = iniXmlNode.ChildNodes.Item(6).InnerText
                Access_Main_Db_Path = iniXmlNode.ChildNodes.Item(7).InnerText
                Access_Db_Path = iniXmlNode.ChildNodes.Item(8).InnerText
                ' Converted to Integer the same way as DataBase_Type above.
                Application_Initialize = iniXmlNode.ChildNodes.Item(9).InnerText

            Next
            iniFileRead = True
            iniXmlList = Nothing
        Catch ex As Exception
        End Try
    End Function
    Public Property DataBase_Type() As Integer
        Get
            Return Me.m_DataBase_Type
        End Get
        Set(ByVal Value As Integer)
            Me.m_DataBase_Type = Value
        End Set
    End Property

    ''' <summary>
    ''' Filled by iniFileRead and otherwise set only through the properties below.
    ''' </summary>
    Private m_Server_Name As String
    Private m_Main_DataBase As String
    Private m_User_Name As String
    Private m_Password As String
    Private m_Mode As String
    Private m_Version As String

    Public Property Server_Name() As String
        Get
            Return Me.m_Server_Name
        End Get
        Set(ByVal Value As String)
            Me.m_Server_Name = Value
        End Set
    End Property

    Public Property Main_DataBase() As String
        Get
            Return Me.m_Main_DataBase
        End Get
        Set(ByVal Value As String)
            Me.m_Main_DataBase = Value
        End Set
    End Property
    Public Property User_Name() As String
        Get
            Return Me.m_User_Name
        End Get
        Set(ByVal Value As String)
            Me.m_User_Name = Value
        End Set
    End Property
    Public Property Password() As String
        Get
            Return Me.m_Password
        End Get
        Set(ByVal Value As String)
            Me.m_Password = Value
        End Set
    End Property
    Public Property Mode() As String
        Get
            Return Me.m_Mode
        End Get
        Set(ByVal Value As String)
            Me.m_Mode = Value
        End Set
    End Property
    Public Property Version() As String
        Get
            Return Me.m_Version
        End Get
        Set(ByVal Value As String)
            Me.m_Version = Value
        End Set
    End Property

    Public Property Access_Main_Db_Path() As String
        Get
            Return Me.m_Access_Main_Db_Path
        End Get
        Set(ByVal Value As String)
            Me.m_Access_Main_Db_Path = Value
        End Set
    End Property

    Public Property Access_Db_Path() As String
        Get
            Return Me.m_Access_Db_Path
        End Get
        Set(ByVal Value As String)
            Me.m_Access_Db_Path = Value
        End Set
    End Property

    Public Property Application_Initialize() As Integer
        Get
            Return Me.m_Application_Initialize
        End Get
        Set(ByVal Value As Integer)
            Me.m_Application_Initialize = Value
        End Set
    End Property

End Class
