Imports System.Security.Cryptography
Imports System.Security.Cryptography.Xml
Imports System.Xml

''' <summary>
''' Builds and saves one XML document, and encrypts its elements with the RSA keys held in the
''' machine's key containers.
''' </summary>
Public Class SASamsInterfaceXMLProcessor
    Dim document As XmlDocument

    Public Sub createDocument()
        Me.document = New XmlDocument
    End Sub
    ''' <summary>
    ''' Adds the document's root element. Nothing leaves the attribute or the text out.
    ''' </summary>
    Public Function addChildOfRoot(name As String, attributeName As String, attributeValue As String, text As String) As XmlElement
        Return Me.addChild(Me.document, name, attributeName, attributeValue, text)
    End Function
    Public Function addChildOfChild(parent As XmlNode, name As String, attributeName As String, attributeValue As String, text As String) As XmlElement
        Return Me.addChild(parent, name, attributeName, attributeValue, text)
    End Function
    Private Function addChild(parent As XmlNode, name As String, attributeName As String, attributeValue As String, text As String) As XmlElement
        Dim element As XmlElement = Me.document.CreateElement(name)
        If attributeName IsNot Nothing Then
            element.SetAttribute(attributeName, attributeValue)
        End If
        If text IsNot Nothing Then
            element.InnerText = text
        End If
        parent.AppendChild(element)
        Return element
    End Function
    Public Sub saveDocument(path As String)
        Me.document.Save(path)
    End Sub
    ''' <summary>
    ''' Imports each key (the XML form of an RSA key) into the container of the same name, where a
    ''' later processor finds it.
    ''' </summary>
    Public Sub updateKeys(luritsKey As String, sasamsKey As String)
        Me.importKey("lurits", luritsKey)
        Me.importKey("sasams", sasamsKey)
    End Sub
    Private Sub importKey(keyName As String, keyXml As String)
        Dim rsa As New RSACryptoServiceProvider(Me.keyContainer(keyName, CspProviderFlags.UseMachineKeyStore))
        ' The key is imported before it is persisted, or else the generated key is kept.
        rsa.FromXmlString(keyXml)
        rsa.PersistKeyInCsp = True
    End Sub
    ''' <summary>
    ''' Throws CryptographicException when no container of that name exists.
    ''' </summary>
    Public Sub deleteKey(keyName As String)
        Dim rsa As New RSACryptoServiceProvider(Me.keyContainer(keyName, CspProviderFlags.UseMachineKeyStore Or CspProviderFlags.UseExistingKey))
        rsa.PersistKeyInCsp = False
        rsa.Clear()
    End Sub
    Private Function keyContainer(keyName As String, flags As CspProviderFlags) As CspParameters
        Dim parameters As New CspParameters
        parameters.KeyContainerName = keyName
        parameters.Flags = flags
        Return parameters
    End Function
    ''' <summary>
    ''' Replaces the first element of that name with EncryptedData: the element is encrypted with
    ''' a new AES-256 session key, which is itself encrypted with the RSA key of the container
    ''' keyName and named by keyName, so that the holder of that key can decrypt it.
    ''' </summary>
    Public Sub encryptXML(elementName As String, keyName As String)
        Dim element As XmlElement = CType(Me.document.GetElementsByTagName(elementName)(0), XmlElement)
        Dim rsa As New RSACryptoServiceProvider(Me.keyContainer(keyName, CspProviderFlags.UseMachineKeyStore Or CspProviderFlags.UseExistingKey))
        Using sessionKey As New RijndaelManaged
            sessionKey.KeySize = 256
            Dim encryptedKey As New EncryptedKey
            encryptedKey.CipherData = New CipherData(EncryptedXml.EncryptKey(sessionKey.Key, rsa, False))
            encryptedKey.EncryptionMethod = New EncryptionMethod(EncryptedXml.XmlEncRSA15Url)
            encryptedKey.KeyInfo.AddClause(New KeyInfoName(keyName))
            Dim encryptedData As New EncryptedData
            encryptedData.Type = EncryptedXml.XmlEncElementUrl
            encryptedData.EncryptionMethod = New EncryptionMethod(EncryptedXml.XmlEncAES256Url)
            encryptedData.KeyInfo.AddClause(New KeyInfoEncryptedKey(encryptedKey))
            encryptedData.CipherData.CipherValue = New EncryptedXml().EncryptData(element, sessionKey, False)
            EncryptedXml.ReplaceElement(element, encryptedData, False)
        End Using
    End Sub

End Class
