''' <summary>
''' Patient number rules.
''' </summary>
Public Class PatientBLL

    ''' <summary>
    ''' Digits alone get the hospital's prefix (PATIENT_NO_PREFIX) and are zero-padded to
    ''' PATIENT_NO_LENGTH digits; anything else comes back as it is.
    ''' </summary>
    Public Function PatientNumberConvert(ByVal ptno As String) As String
        If ptno = "" OrElse Not ptno.All(AddressOf Char.IsDigit) Then Return ptno
        Return ConfigurationManager.AppSettings("PATIENT_NO_PREFIX") & ptno.PadLeft(CInt(ConfigurationManager.AppSettings("PATIENT_NO_LENGTH")), "0"c)
    End Function

End Class
