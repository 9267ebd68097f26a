' Stand-in for the suite's licence check (ClasseSegurancaInterna, AtribuiLicenca and the
' Licenca_DiretorioSite value it sets). No licence exists on any machine here, so it always
' refuses: VerificaSeguranca finds no licence file and AtribuiLicenca accepts nothing.
Namespace ClassesMisterChefNet
    Public Class ClasseSegurancaInterna
        ''' <summary>The licence version, or "" when no licence file is found (always, here).</summary>
        Public Function VerificaSeguranca() As String
            Return ""
        End Function
    End Class

    Public Module Licenca
        ''' <summary>The store's central FTP folder, which a valid licence would name.</summary>
        Public Licenca_DiretorioSite As String = ""

        Public Function AtribuiLicenca(ByVal versao_licenca As String, ByVal formulario As Form) As Boolean
            Return False
        End Function
    End Module
End Namespace
