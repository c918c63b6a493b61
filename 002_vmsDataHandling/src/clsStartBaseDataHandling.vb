' Base class for an add-in built around a frmDataHandling form and a late-bound host object,
' m_vmsObj. Protected helpers read, delete or replace "name=value" lines in a CRLF-separated info
' string. callSetIO stores input and output names and passes them, with the changeable flags, to
' the host's setIOInfoS. show and run start the form and report its isSuccessed flag; m_mainForm
' starts as Nothing, so it must be assigned before these calls.
Imports VRPCOM.CoreLogic
Imports BDMCOM.Common
Public Class clsStartBaseDataHandling

    '**********
    'Declaration
    '**********
    'form
    Protected m_mainForm As frmDataHandling = Nothing
    Protected m_vmsObj As Object

    ' function table of addin
    Protected m_myIconKey As Short

    ' addin icon full path
    Protected m_iconImageName As String
    ' addin help context ID
    Protected m_helpContext As String
    ' addin help file name with full path
    Protected m_helpFile As String

    ' Multi IO
    Protected m_nInput As Integer
    Protected m_nOutput As Integer
    Protected m_inputName() As String
    Protected m_outputName() As String
    Protected m_inputChangeable As Boolean
    Protected m_outputChangeable As Boolean

    '******************
    'Private function
    '******************
    Protected Function readInfoStrMsg(ByVal ifoStr As String, ByVal parameter As String) As String
        Dim pos As Integer
        Dim posEnd As Integer
        Dim msg As String

        msg = ifoStr

        Try
            parameter = parameter + "="
            pos = msg.IndexOf(parameter)

            If pos >= 0 Then
                pos = pos + parameter.Length
                posEnd = msg.IndexOf(ControlChars.CrLf, pos)
                ' The last line may end without a line break.
                If posEnd < 0 Then posEnd = msg.Length
                msg = msg.Substring(pos, posEnd - pos)
            Else

                msg = ""
            End If

        Catch ex As Exception
            msg = ""
        End Try

        Return msg
    End Function

    ''' <summary>
    ''' Removes the key's line together with its CRLF. A line with no CRLF after it is left
    ''' unchanged, and Replace removes every identical copy of that line.
    ''' </summary>
    Protected Function deleteLine(ByVal ifoStr As String, ByVal parameter As String) As String
        Dim posStart As Integer
        Dim posEnd As Integer
        Dim msg As String
        Dim temp As String
        msg = ifoStr

        Try
            parameter = parameter + "="
            posStart = msg.IndexOf(parameter)

            If posStart >= 0 Then
                posEnd = msg.IndexOf(ControlChars.CrLf, posStart)
                If posEnd < 0 Then Return msg
                temp = msg.Substring(posStart, posEnd - posStart + ControlChars.CrLf.Length)
                msg = msg.Replace(temp, "")
            End If

        Catch ex As Exception

        End Try

        Return msg
    End Function


    ''' <summary>
    ''' When no CRLF follows the key, posEnd is -1, Substring throws, and the string is returned
    ''' unchanged.
    ''' </summary>
    Protected Function replaceLine(ByVal ifoStr As String, ByVal parameter As String, ByVal newValue As String) As String
        Dim posStart As Integer
        Dim posEnd As Integer
        Dim msg As String
        Dim temp As String

        msg = ifoStr

        Try
            parameter = parameter + "="
            posStart = msg.IndexOf(parameter)

            If posStart >= 0 Then
                posEnd = msg.IndexOf(ControlChars.CrLf, posStart)
                temp = msg.Substring(posStart, posEnd - posStart)
                msg = msg.Replace(temp, parameter + newValue)

            End If

        Catch ex As Exception

        End Try

        Return msg
    End Function

    Public Function callSetIO(ByVal nInput As Integer, ByVal inputName() As String, _
                        ByVal nOutput As Integer, ByVal outputName() As String) As Object
        callSetIO = False
        Dim i As Integer
        Try

            m_nInput = nInput
            ' ReDim sets the upper bound to n, so the arrays hold n+1 slots and the last one stays
            ' Nothing.
            ReDim m_inputName(nInput)
            For i = 0 To nInput - 1
                m_inputName(i) = inputName(i)
            Next
            m_nOutput = nOutput
            ReDim m_outputName(nOutput)
            For i = 0 To nOutput - 1
                m_outputName(i) = outputName(i)
            Next

            m_vmsObj.setIOInfoS(m_nInput, m_inputName, m_inputChangeable, m_nOutput, m_outputName, m_outputChangeable)

        Catch ex As Exception
            m_vmsObj.printMsgToVMS(ex.Message)
            Exit Function
        End Try

        callSetIO = True

    End Function

    Public Function show() As Boolean
        ' TopMost is set before start so the form opens above the host window.
        m_mainForm.TopMost = True
        m_mainForm.start()
        show = m_mainForm.isSuccessed

    End Function

    Public Function run() As Boolean
        ' Tries the form's run(False) first and falls back to the interactive start when that
        ' returns False.
        If Not m_mainForm.run(False) Then
            m_mainForm.start()
        End If
        run = m_mainForm.isSuccessed
    End Function

    Public Function paramFormCancelIsPushed() As Boolean
        paramFormCancelIsPushed = m_mainForm.isCancellPushed()
    End Function

    Public Sub getInputFormat(ByRef format As String)
        format = "vms,database"
    End Sub

    Public Sub getOutputFormat(ByRef format As String)
        format = "vms"
    End Sub

End Class
