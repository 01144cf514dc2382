Namespace BusinessLayer
    ''' <summary>
    ''' Client for the program serial key service (MinetraLicencias). Each call builds a fresh
    ''' generated client at the URL of My.Settings, sends the AuthHeader and rethrows any failure
    ''' as a plain Exception with the method name as prefix, like CLS_LicenseServiceProxy.
    ''' The header's credentials are not known to this project, so they go out empty.
    ''' </summary>
    Public Class CLS_LicenciasProxy

        Private Function NewService() As MinetraLicencias.Service
            Return New MinetraLicencias.Service With {.AuthHeaderValue = New MinetraLicencias.AuthHeader()}
        End Function

        ''' <summary>"" (or Nothing) means the key may be registered; any other text is the reason it may not.</summary>
        Public Function ProgramSerialKeyIsValidForRegister(ByVal ProgramCode As String, ByVal ProgramSerialKey As String) As String
            Try
                Using _proxyService As MinetraLicencias.Service = NewService()
                    Return _proxyService.ProgramSerialKeyIsValidForRegister(ProgramCode, ProgramSerialKey)
                End Using
            Catch ex As Exception
                Throw New Exception(String.Format("CLS_LicenciasProxy.ProgramSerialKeyIsValidForRegister: {0}", ex.Message))
            End Try
        End Function

        ''' <summary>True when the service registered the key; its refusal text is thrown.</summary>
        Public Function RegisterProgramSerialKey(ByVal ProgramSerialKeyInfo As MinetraLicencias.CLS_ProgramSerialKey_Info) As Boolean
            Dim sError As String = RegisterProgramSerialKey(ProgramSerialKeyInfo.License, ProgramSerialKeyInfo.ProgramCode, ProgramSerialKeyInfo.ProgramSerialKey, ProgramSerialKeyInfo.PcMac)
            If Not String.IsNullOrEmpty(sError) Then
                Throw New Exception(sError)
            End If
            Return True
        End Function

        ''' <summary>Returns the service's error text; "" (or Nothing) means registered.</summary>
        Public Function RegisterProgramSerialKey(ByVal License As String, ByVal ProgramCode As String, ByVal ProgramSerialKey As String, ByVal PcMac As String) As String
            Try
                Using _proxyService As MinetraLicencias.Service = NewService()
                    Return _proxyService.RegisterProgramSerialKey(New MinetraLicencias.CLS_ProgramSerialKey_Info With {.License = License, .ProgramCode = ProgramCode, .ProgramSerialKey = ProgramSerialKey, .PcMac = PcMac, .CreationDate = Date.Now})
                End Using
            Catch ex As Exception
                Throw New Exception(String.Format("CLS_LicenciasProxy.RegisterProgramSerialKey: {0}", ex.Message))
            End Try
        End Function

        ''' <summary>Nothing when the service knows no such key for this licence and program.</summary>
        Public Function GetProgramSerialKey(ByVal License As String, ByVal ProgramCode As String, ByVal ProgramSerialKey As String) As MinetraLicencias.CLS_ProgramSerialKey_Info
            Try
                Using _proxyService As MinetraLicencias.Service = NewService()
                    Return _proxyService.GetProgramSerialKey(License, ProgramCode, ProgramSerialKey)
                End Using
            Catch ex As Exception
                Throw New Exception(String.Format("CLS_LicenciasProxy.GetProgramSerialKey: {0}", ex.Message))
            End Try
        End Function

        ''' <summary>Nothing when no key is registered for this licence, program and machine.</summary>
        Public Function GetProgramSerialKeyByPcMac(ByVal License As String, ByVal ProgramCode As String, ByVal PcMac As String) As MinetraLicencias.CLS_ProgramSerialKey_Info
            Try
                Using _proxyService As MinetraLicencias.Service = NewService()
                    Return _proxyService.GetProgramSerialKeyByPcMac(License, ProgramCode, PcMac)
                End Using
            Catch ex As Exception
                Throw New Exception(String.Format("CLS_LicenciasProxy.GetProgramSerialKeyByPcMac: {0}", ex.Message))
            End Try
        End Function
    End Class
End Namespace
