' Stores SQL Server connection settings in a small XML file: a root "System" element with six
' children in a fixed order. IniFileCreate writes the file, IniUpdate replaces the text of the
' sixth child, and iniFileRead copies all six into the public p-fields. The readers find children
' by position, not by name, so the order IniFileCreate writes is what the other two depend on:
' server, database, user, password, mode, version. Each method logs an exception through
' ErrorLogWrite and then returns False, the function's default value.
Imports System.Xml

Public Class clsIniFile
    Public pSqlServerNm As String
    Public pSqlMainDbNm As String
    Public pSqlUserNm As String
    Public pSqlPass As String
    Public pMode As String
    Public pVersion As String
    ''' <summary>
    ''' Copied from sIniPath when the instance is created, so a later change to sIniPath does not
    ''' move this instance's file.
    ''' </summary>
    Public sPath As String = sIniPath
    ''' <summary>
    ''' The values 0 to 5 match the positions of the child elements under System.
    ''' </summary>
    Enum Sys
        ServerName
        DataBase
        User
        Pass
        Mode
        Version
    End Enum


    Public Function IniFileCreate(ByVal sServerName As String, ByVal sUser As String, ByVal sPass As String, ByVal sMode As String) As Boolean
        Try
            Dim bSts As Boolean = False
            Dim objWtr As XmlWriterSettings = New XmlWriterSettings()
            objWtr.Indent = True
            objWtr.IndentChars = ("    ")

            ' XmlWriter.Create replaces any existing file at sPath, and all six children are
            ' always written together.
            Using writer As XmlWriter = XmlWriter.Create(sPath, objWtr)
                writer.WriteStartElement("System")
                writer.WriteElementString("Server", sServerName)
                ' The database name always comes from MainDB, not from the parameters.
                writer.WriteElementString("DataBase", "" & MainDB & "")
                writer.WriteElementString("User", sUser)
                writer.WriteElementString("Pass", sPass)
                writer.WriteElementString("Mode", sMode)
                ' A new file starts at version "1.1". The element name is never looked up, because
                ' reads go by position.
                writer.WriteElementString("Verstion", "1.1")
                writer.WriteEndElement()
                writer.Flush()
                writer.Close()
            End Using
            bSts = True
            objWtr = Nothing
            Return bSts
        Catch ex As Exception
            ErrorLogWrite(System.Reflection.MethodBase.GetCurrentMethod().Name, System.Reflection.MethodBase.GetCurrentMethod().DeclaringType.ToString(), ex.Message, ex.Source, BtMsgType.BtError, True)
        End Try
    End Function

    Public Function IniUpdate(ByVal sVer As String) As Boolean
        Try
            Dim bSts As Boolean = False

            Dim doc As New XmlDocument
            Dim xnode As XmlNode
            doc.Load(sPath)
            xnode = doc.SelectSingleNode("/System")
            If Not xnode Is Nothing Then
                ' Index 5 is the version element. With fewer than six children, Item returns
                ' Nothing, the assignment throws, and the method logs the error and returns False.
                xnode.ChildNodes.Item(5).InnerText = sVer
            Else
                ' When there is no System root, only this message box is shown. The document is
                ' still saved and True is returned.
                MsgBox("Couldn't find Bob.", MsgBoxStyle.OkOnly, "Where's Bob?")
            End If
            doc.Save(sPath)
            bSts = True
            Return bSts
        Catch ex As Exception
            ErrorLogWrite(System.Reflection.MethodBase.GetCurrentMethod().Name, System.Reflection.MethodBase.GetCurrentMethod().DeclaringType.ToString(), ex.Message, ex.Source, BtMsgType.BtError, True)
        End Try
    End Function
    ''' <summary>
    ''' Reads the path passed in, which hides the global sIniPath and is independent of sPath. A
    ''' missing file returns False without logging.
    ''' </summary>
    Public Function iniFileRead(ByVal sIniPath As String) As Boolean
        Try
            Dim Result As Boolean
            Result = False
            If Not (System.IO.File.Exists(sIniPath)) Then Exit Function

            Dim XDoc As New XmlDocument
            'create an XML document object 
            XDoc.Load(sIniPath)
            Dim SystemFileNodesList As XmlNodeList
            SystemFileNodesList = XDoc.SelectNodes("/System")
            Dim EnvNode As XmlNode
            ' An XML document has a single root, so this loop runs at most once. If the root is
            ' not named System, it runs zero times, the fields keep their old values, and the
            ' method still returns True.
            For Each EnvNode In SystemFileNodesList
                ' XmlDocument drops indentation whitespace by default, so the indented file from
                ' IniFileCreate still has its six elements at positions 0 to 5. An XML comment
                ' inside System would shift those positions.
                pSqlServerNm = EnvNode.ChildNodes.Item(0).InnerText
                pSqlMainDbNm = EnvNode.ChildNodes.Item(1).InnerText
                pSqlUserNm = EnvNode.ChildNodes.Item(2).InnerText
                pSqlPass = EnvNode.ChildNodes.Item(3).InnerText
                pMode = EnvNode.ChildNodes.Item(4).InnerText
                pVersion = EnvNode.ChildNodes.Item(5).InnerText
            Next
            Result = True
            SystemFileNodesList = Nothing
            Return Result
        Catch ex As Exception
            ErrorLogWrite(System.Reflection.MethodBase.GetCurrentMethod().Name, System.Reflection.MethodBase.GetCurrentMethod().DeclaringType.ToString(), ex.Message, ex.Source, BtMsgType.BtError, True)
        End Try
    End Function

End Class
