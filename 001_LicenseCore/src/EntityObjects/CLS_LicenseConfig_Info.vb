' Stores the licence settings as AES-encrypted XML in a file named after the program code, in the
' application's base directory. Save turns the whole object into XML, encrypts it and overwrites
' the file. Load reverses those steps and copies the four values onto the current instance. Both
' use the path that only the one-argument constructor sets.
Imports LORVAVEX.EVRERA.BusinessLayer
Imports LORVAVEX.EVRERA.Components
Imports System.IO

Namespace EntityObjects
Public Class CLS_LicenseConfig_Info

    Private m_ConfigPath As String
    Public Property License As String
    Public Property ProgramCode As String
    Public Property ProgramSerialKey As String
    Public Property PcMac As String

    Public Sub New(ProgramCode As String)
        ' For example, program code "ABC" gives "ABC.sys" next to the executable.
        m_ConfigPath = Path.Combine(AppDomain.CurrentDomain.BaseDirectory, String.Format("{0}.sys", ProgramCode))
    End Sub

    Public Sub New()

    End Sub

    Public Sub Save()
        Try
            Dim strXml = CLS_Xml.SerializeObjectIntoXml(Me)
            File.WriteAllText(m_ConfigPath, CLS_AES.Encrypt(strXml))

        Catch ex As Exception
            Dim msg = String.Format("CLS_LicenseConfig_Info.Save: {0}", ex.Message)
            Console.WriteLine(msg)
            ' Any failure is logged to the console and thrown again, with the method name added to
            ' the front of the message.
            Throw New Exception(msg)
        End Try
    End Sub

    Public Sub Load()
        Try
            ' If there is no file yet, the properties keep their current values and no error is
            ' raised.
            If File.Exists(m_ConfigPath) Then
                Dim encXml = File.ReadAllText(m_ConfigPath)
                Dim strXml = CLS_AES.Decrypt(encXml)
                Dim obj As CLS_LicenseConfig_Info = CType(CLS_Xml.DeserializeXmlIntoObject(strXml, GetType(CLS_LicenseConfig_Info)), CLS_LicenseConfig_Info)
                ' Deserialising creates a separate instance, so its values are copied onto Me and
                ' the path set by the constructor is kept.
                Me.License = obj.License
                Me.ProgramCode = obj.ProgramCode
                Me.ProgramSerialKey = obj.ProgramSerialKey
                Me.PcMac = obj.PcMac
                obj = Nothing
            End If
        Catch ex As Exception
            Dim msg = String.Format("CLS_LicenseConfig_Info.Load: {0}", ex.Message)
            Console.WriteLine(msg)
            Throw New Exception(msg)
        End Try
    End Sub

End Class
End Namespace
