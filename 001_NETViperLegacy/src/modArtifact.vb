Module modArtifact

' ********************************************************************************
'   Module: modArtifact          Project: RPS
'
'   Description: This module contains only code for reading the RPS Artifact
'   data as well as any version checking regarding that data.
'
'   Methods:
'   Public
'       GetArtifact             - Loads the PIFData Artifact object and returns
'                                 data to the calling function
'       IsValidArtifact         - Validates the Version value of the Artifact
'   Private
'       IsValidSystemArtifact   - Validate the System Artifact data
'       IsValidToolkitArtifact  - Validate the Toolkit Artifact data
'
' ********************************************************************************
Private Const mcMODULE_NAME As String = "modArtifact"
Public Const ARTIFACT_KEY As Byte = 1
''' <summary>
''' Compared with the SystemVersion read from the data directory.
''' </summary>
Private Const SYSTEM_VERSION As String = "6.0.0"
Private Const TOOLKIT_VERSION As String = "2.0.0"
''' <summary>
''' Compared part by part with gMajor, gMinor and gBuild in IsValidArtifact, not with stored data.
''' </summary>
Private Const ARTIFACT_VERSION As String = "3.4.9"

Public Enum eArtifactType
   atAll = 0
   atSystemVersion = 1
   atToolkitVersion = 2
End Enum

Public Function GetArtifact(ArtifactType As eArtifactType, _
                            ByRef ArtifactValue As Object) As Integer

' -------------------------------------------------------------------------
'   Function:      GetArtifact
'
'   Returns:       Integer, 0 on success or an Error number
'   Parameters:    (Input) ArtifactType, eArtifactType, indicates what information
'                  to retrieve from the Artifact file.
'                  (Output) ArtifactValue, Object, Contains the value of the Artifact
'                  data requested.
'
'   Description:   This function retrieves the Artifact data and returns it
'                  in the ArtifactValue variable.
' -------------------------------------------------------------------------
On Error GoTo ErrorHandler

Dim objArtifact As Object
Dim lRes        As Integer

   'Get the current version of RPS.exe from the Artifact file
   'Create an instance of the Artifact clsArtifact class and read our register information
   objArtifact = CreateObject("pegmg02.clsArtifact")
   'Load the data from the file into the object
   lRes = objArtifact.Load(gPIFDataDir, ARTIFACT_KEY)
   'Check for success
   If lRes Then
      'Did not load correctly
      Err.Raise(lRes)
   End If

   Select Case ArtifactType
      Case eArtifactType.atAll
         ArtifactValue = objArtifact

      Case eArtifactType.atSystemVersion
         ArtifactValue.FullVersion = objArtifact.SystemVersion

      Case eArtifactType.atToolkitVersion
         ArtifactValue.FullVersion = objArtifact.ToolkitVersion
      Case Else
         ' IsValidArtifact raises this same code for an unsupported type.
         Err.Raise(-2147218298)
   End Select

   ' On failure the return value is that error number, and ArtifactValue is left as the caller
   ' passed it.
   GetArtifact = 0

ErrorHandlerExit:
' Errors while releasing the object are ignored, so the handler cannot be re-entered.
On Error Resume Next

   ' Only the local reference is cleared. With atAll, the caller keeps the object returned in
   ' ArtifactValue.
   objArtifact = Nothing

   Exit Function

ErrorHandler:

   ' Err.Number here is either the nonzero Load result re-raised above, or any error raised while
   ' creating or reading the object.
   GetArtifact = Err.Number

   Resume ErrorHandlerExit

End Function

Public Function IsValidArtifact(ArtifactType As eArtifactType, _
                                Optional ByRef ShowPrompt As Boolean = True) As Boolean

' -------------------------------------------------------------------------
'   Function:      IsValidArtifact
'
'   Returns:       Boolean value (True/False)
'   Parameters:    ArtifactType, eArtifactType, the Artifact data to test
'                  ShowPrompt, Boolean, show a message if the data is not valid
'   Description:   This function tests the ArtifactType for validity
' -------------------------------------------------------------------------
On Error GoTo ErrorHandler

Dim objVersion    As clsVersion
Dim sPrompt       As String
Dim lButtons      As MsgBoxStyle
Dim sTitle        As String
Dim bValid        As Boolean

   objVersion = New clsVersion

   objVersion.FullVersion = ARTIFACT_VERSION

   ' Each part is compared on its own, not as a whole version. With ARTIFACT_VERSION 3.4.9,
   ' globals of 3.4.9 or 2.0.0 pass, but 2.5.0 fails because 5 > 4. Passing skips every
   ' stored-data check below.
   If gMajor <= objVersion.Major Then
      If gMinor <= objVersion.Minor Then
         If gBuild <= objVersion.Revision Then
            bValid = True
         End If
      End If
   End If

   ' ArtifactType is only checked on this path. So atAll returns True when the test above passes,
   ' and otherwise returns False through the raised error, with no message.
   If Not bValid Then
      Select Case ArtifactType
         Case eArtifactType.atSystemVersion
            bValid = IsValidSystemArtifact(sPrompt, lButtons, sTitle)
         Case eArtifactType.atToolkitVersion
            bValid = IsValidToolkitArtifact(sPrompt, lButtons, sTitle)
         Case Else
            Err.Raise(-2147218298)
      End Select

      'Only prompt if we don't like the artifact and there is a prompt filled in
      If Not bValid And sPrompt <> "" And ShowPrompt Then
         ' The toolkit check never sets Title, so its messages always use the untitled call.
         If sTitle <> "" Then
            MsgBox(sPrompt, lButtons, sTitle)
         Else
            MsgBox(sPrompt, lButtons)
         End If
      End If
   End If

   IsValidArtifact = bValid

ErrorHandlerExit:
On Error Resume Next

   objVersion = Nothing

   Exit Function

ErrorHandler:

   IsValidArtifact = False
   Resume ErrorHandlerExit

End Function

Private Function IsValidSystemArtifact(ByRef Prompt As String, _
                                       ByRef Buttons As MsgBoxStyle, _
                                       ByRef Title As String) As Boolean

' -------------------------------------------------------------------------
'   Function:      IsValidSystemArtifact
'
'   Returns:       Boolean value (True/False)
'   Parameters:    (Output) Prompt, Buttons, Title of the message to show
'   Description:   This function tests the SystemVersion for validity
' -------------------------------------------------------------------------
On Error GoTo ErrorHandler

Dim lRes    As Integer
Dim objCurrentVersion   As clsVersion
Dim objArtifactVersion  As clsVersion
Dim bRes    As Boolean

   'Initialize variables
   Prompt = ""
   objCurrentVersion = New clsVersion
   objArtifactVersion = New clsVersion

   'Attempt to get the system version out of the artifact file
   'lRes = On successful execution will return 0
   'lRes = Will be non-zero if an error was detected
   lRes = GetArtifact(eArtifactType.atSystemVersion, objArtifactVersion)

   'If no failure, continue
   If lRes = 0 Then

      'Compare with the constant at the top of the module
      objCurrentVersion.FullVersion = SYSTEM_VERSION
      ' The stored major version must equal that of SYSTEM_VERSION. With 6.0.0, stored 6.3.1 is
      ' valid, while 5.9.0 and 7.0.0 are not.
      If objCurrentVersion.Major = objArtifactVersion.Major Then
         bRes = True
         ' A newer stored minor or revision leaves the result True, so IsValidArtifact shows no
         ' message for it. The revision is only compared when the minor is not newer.
         If objCurrentVersion.Minor < objArtifactVersion.Minor Then
            Buttons = vbExclamation
         'Compare build revision versions
         ElseIf objCurrentVersion.Revision < objArtifactVersion.Revision Then
            Buttons = vbInformation
         End If
      Else
         bRes = False
         Buttons = vbCritical
         Title = GetMultiString(836)
         ' Message 821 covers stored data with a newer major version, and 820 an older one.
         If objCurrentVersion.Major < objArtifactVersion.Major Then
            Prompt = GetMultiString(821)
         Else
            Prompt = GetMultiString(820)
         End If
      End If
   Else
      bRes = False
      Buttons = vbCritical
      ' These three return codes get message 822 with no title. Any other failure code gets
      ' message 826 with title 836.
      If lRes = 1 Or lRes = 76 Or lRes = 52 Then
         Prompt = GetMultiString(822)
         Prompt = ReplaceVariable(Prompt, "APP_NAME", "RPS")
         Prompt = ReplaceVariable(Prompt, "CRLF", vbCrLf)
      Else
         Prompt = GetMultiString(826)
         Prompt = ReplaceVariable(Prompt, "APP_NAME", "RPS")
         Title = GetMultiString(836)
      End If
   End If

   'Return the values
   IsValidSystemArtifact = bRes

ErrorHandlerExit:
On Error Resume Next

   'Destroy variables
   objCurrentVersion = Nothing
   objArtifactVersion = Nothing

   Exit Function

ErrorHandler:

   IsValidSystemArtifact = False
   Prompt = GetMultiString(826)
   Prompt = ReplaceVariable(Prompt, "APP_NAME", "RPS")
   Buttons = vbCritical
   Resume ErrorHandlerExit

End Function

Private Function IsValidToolkitArtifact(ByRef Prompt As String, _
                                        ByRef Buttons As MsgBoxStyle, _
                                        ByRef Title As String) As Boolean

' -------------------------------------------------------------------------
'   Function:      IsValidToolkitArtifact
'
'   Returns:       Boolean
'   Parameters:    (Output) Prompt, Buttons, Title of the message to show
'   Description:   This function tests the ToolkitVersion for validity
' -------------------------------------------------------------------------
On Error GoTo ErrorHandler

Dim lRes    As Integer
Dim objCurrentVersion   As clsVersion
Dim objArtifactVersion  As clsVersion
Dim bRes    As Boolean

   'Initialize variables
   Prompt = ""
   objCurrentVersion = New clsVersion
   objArtifactVersion = New clsVersion

   'Attempt to get the toolkit version out of the artifact file
   'lRes = On successful execution will return 0
   'lRes = Will be non-zero if an error was detected
   lRes = GetArtifact(eArtifactType.atToolkitVersion, objArtifactVersion)

   'If no failure, continue
   If lRes = 0 Then

      'Compare with the constant at the top of the module
      objCurrentVersion.FullVersion = TOOLKIT_VERSION
      ' Only a newer stored major version is rejected. With TOOLKIT_VERSION 2.0.0, stored 1.5.0 is
      ' valid and 3.0.0 is not.
      If objCurrentVersion.Major < objArtifactVersion.Major Then
         bRes = False
         Prompt = GetMultiString(827)
         Prompt = ReplaceVariable(Prompt, "APP_NAME", "RPS")
         Prompt = ReplaceVariable(Prompt, "CRLF", vbCrLf)
         Buttons = vbCritical
      Else
         'If the major version is higher, it is ok...
         bRes = True
         If objCurrentVersion.Minor < objArtifactVersion.Minor Then
            Buttons = vbExclamation
            'compare build revision versions
         ElseIf objCurrentVersion.Revision < objArtifactVersion.Revision Then
            Buttons = vbInformation
         End If
      End If
   Else
      bRes = False
      Buttons = vbCritical
      ' Only code 1 gets message 831. Every other code, as in the error handler, gets 835 without
      ' the APP_NAME substitution.
      If lRes = 1 Then
         Prompt = GetMultiString(831)
         Prompt = ReplaceVariable(Prompt, "APP_NAME", "RPS")
         Prompt = ReplaceVariable(Prompt, "CRLF", vbCrLf)
      Else
         Prompt = GetMultiString(835)
      End If
   End If

   'Return the values
   IsValidToolkitArtifact = bRes

ErrorHandlerExit:
On Error Resume Next

   'Destroy variables
   objCurrentVersion = Nothing
   objArtifactVersion = Nothing

   Exit Function

ErrorHandler:

   IsValidToolkitArtifact = False
   Prompt = GetMultiString(835)
   Buttons = vbCritical
   Resume ErrorHandlerExit

End Function


End Module
