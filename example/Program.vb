' Example: looks one id up through Prefill and prints each of its get... values.
' Start: PrefillExample.exe CIN|DIN|LLPIN <id>
Module Program

    ''' <summary>
    ''' args(0) chooses the lookup kind and args(1) is the id. With fewer than two arguments, the
    ''' array access throws.
    ''' </summary>
    Sub Main(ByVal args() As String)
        Dim oPrefill As New PrefillBELLERA.Prefill()
        Dim names() As String
        Dim found As Boolean

        Select Case args(0)
            Case "CIN"
                found = oPrefill.setCIN(args(1))
                ' Each name must match a public, parameterless method of Prefill exactly.
                ' Otherwise, CallByName throws when the loop reaches it.
                names = {"getName", "getAddress", "getEmail", "getPhone", "getPublicOrPrivate", "getROCCode", "getState", "getCategory", "getSubCategory", "getIncDate"}
            Case "DIN"
                found = oPrefill.setDIN(args(1))
                names = {"getDName", "getDFathName", "getDdob", "getDInTaxPAN", "getDNationality", "getDPassportNo", "getDVoterIdCardNo", "getDAddress", "getDFName", "getDMName", "getDLName", "getDEMail", "getDGender"}
            ' Any first argument other than CIN or DIN is treated as an LLPIN.
            Case Else
                found = oPrefill.setLLPIN(args(1))
                names = {"getLLPName", "getLLPAddress", "getLLPEmail", "getLLPState", "getLLPIncDate", "getLLPBusAct"}
        End Select

        Console.WriteLine(args(0) & " " & args(1) & If(found, " found", " not found"))
        ' The getters are never called after a failed lookup.
        If Not found Then Exit Sub
        For Each name As String In names
            ' CallByName binds late by name. CStr then turns whatever the getter returns into
            ' text.
            Console.WriteLine(name & ": " & CStr(CallByName(oPrefill, name, CallType.Method)))
        Next
    End Sub

End Module
