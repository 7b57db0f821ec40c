' Implements a licensing control that ties a program to one machine: it builds a machine code
' (MID) from a saved two-letter seed, the stored program ID and sequence, the software ID and, for
' versions 1 and 2, a hardware identifier, then turns a MID into an activation code and checks
' activation codes against this machine. Four generations of the scheme sit side by side, each
' with its own seed setting, its own LicenseKeys compose and parse pair and its own license file
' call. Program ID and sequence are held only scrambled and are unscrambled on every use.
' LicenseHelper carries the shared state: the chosen hardware identifier, its label and
' DefaultPrecision, whose value 100 makes the properties report fixed demo values. The Load
' handler, or Load_TELTATRAProperty, resolves the identifier and validates the saved activation,
' and once it finishes MyMidCode and MyActCode stop accepting writes.
Imports System.Runtime.InteropServices
Imports System.Runtime.CompilerServices
Imports System.Management
Imports HardwareLicense
Imports LicenseGenerator
Imports CopyControllerMid
Imports HardwareProbe
Imports DiskLabelReader

Namespace ZalviRo
Public Class CopyController


    Const g_TELTATRA02_VersionNo As String = "2.0"
    Const g_CaptionString As String = "Copy Controller " + "Ver " + g_TELTATRA02_VersionNo     ' used in Message box caption


    Private g_VersionNo As String = g_TELTATRA02_VersionNo   'Version no can not be changed by user (read only property)
    ''' <summary>
    ''' Starts at 1. After the design-host load, the P_SoftwareID setter only accepts 1 to 26, and
    ''' only 1 while DefaultPrecision is 100.
    ''' </summary>
    Private g_SoftwareID As Int16 = 1
    ''' <summary>
    ''' An empty value means not yet set; Initialization and ReadModeCopy replace it with a
    ''' generated seed string or the demo ID, both scrambled with ScrambleString(True, ...).
    ''' </summary>
    Private g_ProgramID As String = ""           'ProgramID stored scrambled
    Private g_Sequence As String = ""            'Sequence stored scrambled
    Private g_UniqueID_Is As AUTO_MANUAL = AUTO_MANUAL.E_AUTO_SEEK 'AUTO OR MANUAL
    ''' <summary>
    ''' Matters only while g_UniqueID_Is is manual. The G_UniqueID1 getter and the G_UniqueID_Is1
    ''' setter both force it back to E_AUTOSEEK while auto-seek is selected.
    ''' </summary>
    Private g_UniqueID As AUTO_BASEBORD_HDD_PROC_MAC = AUTO_BASEBORD_HDD_PROC_MAC.E_AUTOSEEK
    ''' <summary>
    ''' Snapshot of P_SoftwareID taken before Initialization can overwrite g_SoftwareID with the
    ''' demo value 1; ReadModeCopy copies it back when the activation proves valid.
    ''' </summary>
    Private g_SoftwareID_ForTELTATRA As Int16
    ''' <summary>
    ''' Caches the last code read by M_GetActCode1FromRCKLIC1_DLL. M_UnprotectAct1 does not rewrite
    ''' the version 1 license file when the code it checks equals this value; the next three fields
    ''' play the same role for versions 2, 3 and 4.
    ''' </summary>
    Private g_ActivationCode1_ForTELTATRA As String
    Private g_ActivationCode2_ForTELTATRA As String
    Private g_ActivationCode3_ForTELTATRA As String
    Private g_ActivationCode4_ForTELTATRA As String

    ''' <summary>
    ''' Set to True only on the design-host branch of the Load handler. Until then every property
    ''' setter takes its early branch and stores the value without validation or messages.
    ''' </summary>
    Public IsFormLoaded As Boolean = False

    ''' <summary>
    ''' While these are True, the MyMidCode and MyActCode setters write through to LicenseHelper.
    ''' The constructor raises them and the Load handler clears them after Initialization has filled
    ''' both codes.
    ''' </summary>
    Private zzzCreatedViaCopyTest As Boolean = False
    Private zzzCreatedViaUserAccess As Boolean = False

    ''' <summary>
    ''' Raised by the property setters after a change or a successful validation, so a host can
    ''' refresh anything derived from these values.
    ''' </summary>
    Public Event P_UniqueIDIsAsChange()
    Public Event P_ProgramIDChange()
    Public Event P_SequenceChange()
    Public Event P_UniqueIDSeekChange()
    Public Event P_SoftwareIDChange()


#Region "My Own user Control Section"
    '---------------------------------------------------------------------------------------
    Public Sub New()
        ' The caption and radix are set before InitializeComponent so that any LicenseHelper
        ' message raised during setup already carries the version caption.
        MyBase.New()
        '------------------------------------------------------------------
        LicenseHelper.MessageCaption = g_CaptionString
        Randomize(Timer * 100)
        ' Initialization later replaces this time-based radix with a fixed value before any code
        ' is built, so this value only lasts until Load.
        LicenseHelper.DefaultRadix = Timer

        ' Both flags must be True before Load runs, because Initialization assigns MyMidCode and
        ' MyActCode and those setters ignore writes once the flags are cleared.
        zzzCreatedViaCopyTest = True
        zzzCreatedViaUserAccess = True
        InitializeComponent()
        lblVersionName.Text = g_CaptionString
        ' The control stays hidden; it is used for its properties and methods rather than as
        ' visible UI.
        Visible = False
    End Sub
    'Use when the application loads the control properties without loading the form.
    Public Sub Load_TELTATRAProperty()
        ' Passing Nothing is harmless because the handler reads neither sender nor e. This path
        ' runs the same checks as a real Load, including clearing the write flags.
        TELTATRA02_Load(Nothing, Nothing)
    End Sub
    Private Sub TELTATRA02_Load(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles MyBase.Load
        ' Only in the design host is IsFormLoaded raised and the interactive ReadModeCopy run;
        ' elsewhere Initialization runs silently through SetSoftware_ID_For_Type.
        If IsDesignmode1() = True Then
            IsFormLoaded = True
            SetSoftware_ID_For_Type()
            ReadModeCopy()
        Else
            SetSoftware_ID_For_Type()
        End If

        ' Cleared last, after Initialization and ReadModeCopy have written the codes, so later
        ' outside writes to MyMidCode and MyActCode have no effect.
        zzzCreatedViaCopyTest = False
        zzzCreatedViaUserAccess = False
    End Sub
    ''' <summary>
    ''' Shows the demo screen modally with its demo label emptied, then closes and disposes it so
    ''' each call builds a fresh form.
    ''' </summary>
    Public Sub ShowAboutBox()
        Dim frmDemoScreen1 As New FrmDemoScreen
        frmDemoScreen1.lblCopyControlerVer.Text = g_CaptionString
        frmDemoScreen1.LblDemoCopy.Text = ""
        frmDemoScreen1.ShowDialog()
        frmDemoScreen1.Close()
        frmDemoScreen1.Dispose()
        frmDemoScreen1 = Nothing
    End Sub

    'Property Default is Version No.
    Property P_VersionNo() As String
        Get
            ' The setter is empty, so this getter always returns the version constant whatever a
            ' host assigns.
            Return g_VersionNo
        End Get
        Set(ByVal Value As String)

        End Set
    End Property

    Property P_SoftwareID() As Int16
        Get
            ' The demo check comes first, so with DefaultPrecision 100 the reported ID is 1 even
            ' if g_SoftwareID holds another value.
            If LicenseHelper.DefaultPrecision = 100 Then Return 1
            Return g_SoftwareID
        End Get
        Set(ByVal Value As Int16)
            ' Before the design-host load the value is stored raw, with no range or demo check and
            ' no event.
            If Not IsFormLoaded Then
                g_SoftwareID = Value
                Exit Property
            End If
            ' For example 27 or 0 shows the message and leaves g_SoftwareID unchanged, as does any
            ' value when the demo rule below rejects it.
            If (Not (Value >= 1 And Value <= 26)) Then
                MsgBox("SoftwareID Must Be Between 1 To 26", MsgBoxStyle.Exclamation, g_CaptionString)
                Exit Property
            End If

            If LicenseHelper.DefaultPrecision = 100 And Value <> 1 Then
                Value = 1
                MsgBox("You can not change Software ID in Demo version", MsgBoxStyle.OkOnly, g_CaptionString)
                Exit Property
            End If
            ' The seed state is resynced only on a real change, but the change event is raised for
            ' every value that passes the checks, including an unchanged one.
            If g_SoftwareID <> Value Then
                g_SoftwareID = Value
                LicenseKeys.SyncSeedState()
            End If

            RaiseEvent P_SoftwareIDChange()

        End Set
    End Property
    ''' <summary>
    ''' Every assignment, including the self-assignment in ReadModeCopy, recomputes the hardware
    ''' identifier and resyncs the seed state; choosing auto-seek also resets the manual source.
    ''' </summary>
    Private Property G_UniqueID_Is1() As AUTO_MANUAL
        Get
            Return g_UniqueID_Is
        End Get
        Set(ByVal Value As AUTO_MANUAL)

            g_UniqueID_Is = Value

            If Value = AUTO_MANUAL.E_AUTO_SEEK Then
                g_UniqueID = AUTO_BASEBORD_HDD_PROC_MAC.E_AUTOSEEK
            End If
            ' The identifier must be recomputed before SyncSeedState so the resync sees the
            ' identifier for the newly chosen mode.
            Prepare_UniqueID()
            LicenseKeys.SyncSeedState()

            RaiseEvent P_UniqueIDSeekChange()
        End Set

    End Property
    ''' <summary>
    ''' Reading while auto-seek is selected also writes E_AUTOSEEK back into the field, so the
    ''' getter never reports a stale manual choice.
    ''' </summary>
    Private Property G_UniqueID1() As AUTO_BASEBORD_HDD_PROC_MAC
        Get
            If g_UniqueID_Is = AUTO_MANUAL.E_AUTO_SEEK Then
                g_UniqueID = AUTO_BASEBORD_HDD_PROC_MAC.E_AUTOSEEK
            End If
            Return g_UniqueID
        End Get
        Set(ByVal Value As AUTO_BASEBORD_HDD_PROC_MAC)
            ' Stored without checking g_UniqueID_Is; Prepare_UniqueID only uses this value when
            ' manual mode is selected and DetectSelectionMode returns E_AUTOSEEK.
            g_UniqueID = Value
            Prepare_UniqueID()
            LicenseKeys.SyncSeedState()

            RaiseEvent P_UniqueIDIsAsChange()
        End Set

    End Property


    'Each PC has a Unique Id for a particular software.
    Property P_UniqueID() As String
        '(No Property Code Is Required....this Property only to show the Value.
        Get
            ' Returns whatever identifier Prepare_UniqueID last stored, which can come from the
            ' baseboard, disk or processor source rather than a network adapter.
            Return LicenseHelper.MacAddress
        End Get
        Set(ByVal Value As String)
        End Set

    End Property

    Property P_UniqueID_Type() As BASEBORD_HDD_PROC_MAC_LABEL
        '(No Property Code Is Required....This Property only to Show the value
        Get
            ' The label is filled by GetHardwareIdentifier, which receives it by reference from
            ' Prepare_UniqueID, so it names the source of the identifier shown by P_UniqueID.
            Return LicenseHelper.HardwareLabel
        End Get
        Set(ByVal Value As BASEBORD_HDD_PROC_MAC_LABEL)
        End Set

    End Property
    Property P_GetMID1() As String
        '(No Property Code Is Required....This Property only to Show the value
        Get
            Dim pMIDSD As String

            ' The two-letter seed is saved under MIDSD, so the MID for this machine stays the same
            ' across runs until the setting is lost or replaced.
            pMIDSD = LicenseHelper.AccessAppSetting("G", "MIDSD", "")
            If Len(pMIDSD) = 2 Then
                ' The stored seed is kept only if it is exactly two characters, both A to Z. For
                ' example "QZ" is kept, while "Qz", "Q1" or "QZX" are replaced by new random
                ' letters, which are saved at once.
                If Not (Asc(Mid(pMIDSD, 1, 1)) >= Asc("A") And Asc(Mid(pMIDSD, 1, 1)) <= Asc("Z") And Asc(Mid(pMIDSD, 2, 1)) >= Asc("A") And Asc(Mid(pMIDSD, 2, 1)) <= Asc("Z")) Then
                    pMIDSD = ""
                End If
            Else
                pMIDSD = ""
            End If


            If pMIDSD = "" Then
                pMIDSD = LicenseKeys.RandomLetters()
                LicenseHelper.AccessAppSetting("S", "MIDSD", pMIDSD)
            End If

            Dim mSequence1 As String
            Dim mProgramID1 As String
            Dim GetMid21 As String

            ' ProgramID and sequence are unscrambled here and passed in clear form to the key
            ' builder, which never sees the scrambled fields.
            mProgramID1 = LicenseKeys.ScrambleString(False, g_ProgramID, "")
            mSequence1 = LicenseKeys.ScrambleString(False, g_Sequence, "")

            ' The version 1 MID binds the seed, the current hardware identifier and its label, the
            ' software ID and DefaultPrecision under this program's ID and sequence.
            GetMid21 = LicenseKeys.ComposeLicenseKey(mProgramID1, pMIDSD, LicenseHelper.MacAddress, LicenseHelper.HardwareLabel, g_SoftwareID, LicenseHelper.DefaultPrecision, mSequence1)

            Return PastDasIntoString(GetMid21, "5444", "")

        End Get
        Set(ByVal Value As String)
        End Set

    End Property


    Property P_ProgramID() As String
        Get

            ' Demo mode reports the fixed demo ID regardless of what is stored.
            If LicenseHelper.DefaultPrecision = 100 Then Return "0123456789ABCDEF01234567"
            Return LicenseKeys.ScrambleString(False, g_ProgramID, "")
        End Get
        Set(ByVal Value As String)
            ' Before the design-host load, any text is scrambled and stored, including text of the
            ' wrong length or with non-hex characters.
            If Not IsFormLoaded Then
                g_ProgramID = LicenseKeys.ScrambleString(True, Value, "")
                Exit Property
            End If
            ' Checks run in order: length 24, then hex characters only, then the demo lock, so a
            ' 23-character value reports the length message even if it also has non-hex
            ' characters.
            If Len(Value) <> 24 Then
                MsgBox("ProgramID Must have 24 Character (All Character of ProgramID Must be 0 To 9 OR A To F)", MsgBoxStyle.Exclamation, LicenseHelper.MessageCaption)
                Exit Property
            End If
            If Not LicenseHelper.IsHexString(Value) Then
                MsgBox("Invalid ProgramID !,All Character of ProgramID Must be 0 To 9 OR A To F", MsgBoxStyle.Exclamation, LicenseHelper.MessageCaption)
                Exit Property
            End If

            If LicenseHelper.DefaultPrecision = 100 And Value <> "0123456789ABCDEF01234567" Then
                Value = "0123456789ABCDEF01234567"                      'Demo Version copy ID 
                MsgBox("You can not change Program ID in Demo version", MsgBoxStyle.OkOnly, g_CaptionString)
                Exit Property

            End If

            ' Only a value that differs from the current unscrambled ID is stored, followed by a
            ' resync, a repaint and the change event; an equal value changes nothing and raises no
            ' event.
            If (LicenseHelper.DefaultPrecision <> 100) And (Value <> LicenseKeys.ScrambleString(False, g_ProgramID, "")) Then
                g_ProgramID = LicenseKeys.ScrambleString(True, Value, "")
                LicenseKeys.SyncSeedState()
                Me.Refresh()
                RaiseEvent P_ProgramIDChange()
            End If

        End Set
    End Property

    ''' <summary>
    ''' The setter is empty; the value is derived from DefaultPrecision alone.
    ''' </summary>
    Property P_LicenseNo() As String
        Get

            If LicenseHelper.DefaultPrecision = 100 Then Return "DEMO"
            ' Pads with zeros and keeps the last five characters: 42 gives "00042" and so
            ' "L00042", while 123456 gives "L23456" because its leading digit is cut off.
            Return "L" & Microsoft.VisualBasic.Right("0000" & Trim(Str(LicenseHelper.DefaultPrecision)), 5)

        End Get
        Set(ByVal Value As String)
        End Set
    End Property

    Property P_Sequence() As String
        Get

            ' Demo mode reports the plain A to Z alphabet as the sequence.
            If LicenseHelper.DefaultPrecision = 100 Then Return "ABCDEFGHIJKLMNOPQRSTUVWXYZ"
            Return LicenseKeys.ScrambleString(False, g_Sequence, "")

        End Get
        Set(ByVal Value As String)

            Dim ret2 As Int16
            If Not IsFormLoaded Then
                g_Sequence = LicenseKeys.ScrambleString(True, Value, "")
                Exit Property
            End If
            ' The character check comes before the length check, so a string with a repeated
            ' letter reports the repeat message even if it is also too short.
            ret2 = LicenseKeys.ValidateCharacters(Value)
            If ret2 = -1 Then
                MsgBox("Invalid Sequence number. All character must be between (A to Z) OR (0 to 9) ", MsgBoxStyle.OkOnly, g_CaptionString)
                Exit Property
            ElseIf ret2 = -2 Then
                MsgBox("Invalid Sequence number. Any character of Sequence string must not be repeat", MsgBoxStyle.OkOnly, g_CaptionString)
                Exit Property
            ElseIf Len(Value) <> 26 Then
                MsgBox("Sequence String length Must be 26 character", MsgBoxStyle.OkOnly, g_CaptionString)
                Exit Property
            End If

            ' In demo mode anything but the plain alphabet is refused with a message and nothing
            ' is stored.
            If LicenseHelper.DefaultPrecision = 100 And Value <> "ABCDEFGHIJKLMNOPQRSTUVWXYZ" Then
                Value = "ABCDEFGHIJKLMNOPQRSTUVWXYZ"
                MsgBox("You can not change Sequence no in Demo version", MsgBoxStyle.OkOnly, g_CaptionString)
                Exit Property
            End If

            ' Only a changed sequence is stored, resynced and announced; an equal value raises no
            ' event.
            If ((LicenseHelper.DefaultPrecision <> 100) And (Value <> LicenseKeys.ScrambleString(False, g_Sequence, ""))) Then
                g_Sequence = LicenseKeys.ScrambleString(True, Value, "")
                LicenseKeys.SyncSeedState()
                RaiseEvent P_SequenceChange()
            End If

        End Set
    End Property

    ''' <summary>
    ''' The getter and setter go straight through to LicenseHelper.LastErrorMessage, so the value is
    ''' shared with any other code using LicenseHelper.
    ''' </summary>
    Public Property MyMidCode() As String
        Get
            Return LicenseHelper.LastErrorMessage
        End Get
        Set(ByVal Value As String)

            ' Writes are accepted only between construction and the end of the Load handler;
            ' afterwards they are silently dropped.
            If zzzCreatedViaCopyTest Then
                LicenseHelper.LastErrorMessage = Value
            End If
        End Set
    End Property

    Public Property MyActCode() As String
        Get
            Return LicenseHelper.LastWarningMessage
        End Get
        Set(ByVal Value As String)
            ' Same rule as MyMidCode: the value is only written while the construction-time flag
            ' is still set.
            If zzzCreatedViaUserAccess Then
                LicenseHelper.LastWarningMessage = Value
            End If
        End Set
    End Property

    'Test Property
    Property Set_Activation() As String
        Get
            Return ""
        End Get
        Set(ByVal Value As String)
            ' Acts only inside a process named DEVENV and only for the value "*"; any other
            ' assignment is ignored and reading always returns an empty string.
            If Not IsDesignmode1() Then Exit Property
            If Value <> "*" Then Exit Property

            Dim frmMidCode1 As MidCodeForm
            frmMidCode1 = New MidCodeForm
            frmMidCode1.lblCopyControlerVer.Text = g_CaptionString
            frmMidCode1.ShowDialog()
            frmMidCode1.Dispose()
            frmMidCode1 = Nothing
            ' After the code form closes, the full design-host check runs again, so a code entered
            ' in the form is validated and saved as in Load.
            ReadModeCopy()
        End Set
    End Property



#End Region
    '==============================================================================================
#Region "Version 1 no compatibilities"

    ''' <summary>
    ''' Decodes a version 1 MID with this control's unscrambled program ID and sequence, returning
    ''' the hardware identifier, its label and the software ID through the ByRef arguments; the
    ''' generators in this class treat a non-zero result as failure.
    ''' </summary>
    Public Function M_UnProtectMID1(ByVal pMIDCode1 As String, ByRef pUniqueID As String, ByRef pUniqueID_Type As BASEBORD_HDD_PROC_MAC_LABEL, ByRef pSoftwareID As Int16) As Int16

        Dim mProgramID1 As String, mSequence1 As String
        Dim ret2 As Int16

        mProgramID1 = LicenseKeys.ScrambleString(False, g_ProgramID, "")
        mSequence1 = LicenseKeys.ScrambleString(False, g_Sequence, "")

        ret2 = LicenseKeys.ParseLicenseKey17(pMIDCode1, mProgramID1, pUniqueID, pUniqueID_Type, pSoftwareID, LicenseHelper.DefaultPrecision, mSequence1)

        Return ret2

    End Function

    ''' <summary>
    ''' Returns either a version 1 activation code or the decoder's error number as text.
    ''' </summary>
    Public Function M_GetAct1(ByVal pMIDCode1 As String) As String

        Dim retS As String, retL As Int16
        Dim MidCode1 As String, ActivationCode1 As String
        Dim UniqueID1 As String = "", UniqueID_Type As BASEBORD_HDD_PROC_MAC_LABEL, SoftwareID1 As Int16
        Dim mProgramID1 As String, mSequence1 As String

        mProgramID1 = LicenseKeys.ScrambleString(False, g_ProgramID, "")
        mSequence1 = LicenseKeys.ScrambleString(False, g_Sequence, "")

        retL = LicenseKeys.ParseLicenseKey17(pMIDCode1, mProgramID1, UniqueID1, UniqueID_Type, SoftwareID1, LicenseHelper.DefaultPrecision, mSequence1)
        If retL <> 0 Then
            ' Str pads positive numbers with a space, so Trim is needed: 3 becomes "3", while -3
            ' is returned as "-3".
            retS = Trim(Str(retL))
        Else
            ' The activation is keyed on the first two MID characters plus the decoded identifier
            ' and software ID, so the same MID always yields the same activation code.
            MidCode1 = LicenseKeys.DeriveTwoLetterCode(Microsoft.VisualBasic.Left(pMIDCode1, 2) & UniqueID1 & CStr(SoftwareID1))
            ActivationCode1 = LicenseKeys.ComposeShortKey(mProgramID1, MidCode1, UniqueID1, SoftwareID1, LicenseHelper.DefaultPrecision, mSequence1)
            retS = PastDasIntoString(ActivationCode1, "4444", "")
        End If

        Return retS

    End Function

    ''' <summary>
    ''' Decodes a version 1 activation code and checks it against this machine; the decoded
    ''' identifier and software ID are returned through the ByRef arguments even when the check
    ''' fails.
    ''' </summary>
    Public Function M_UnprotectAct1(ByVal pActivationCode1 As String, ByRef pUniqueID As String, ByRef pSoftwareID As Int16, _
                                    ByVal pActivationCodeFilePath As String, _
                                    Optional ByRef pIsCreateRCKLIC1_DLLIfSuccess As Boolean = True) As Int16

        Dim ret9 As Int16
        Dim mProgramID1 As String, mSequence1 As String
        Dim mUniqueID As String = "", mSoftwareID As Int16

        mProgramID1 = LicenseKeys.ScrambleString(False, g_ProgramID, "")
        mSequence1 = LicenseKeys.ScrambleString(False, g_Sequence, "")

        ' The ByRef outputs are copied below before the result is examined, so a caller sees the
        ' decoded values even for a code that belongs to another machine.
        ret9 = LicenseKeys.ParseKey16(pActivationCode1, mProgramID1, mUniqueID, mSoftwareID, LicenseHelper.DefaultPrecision, mSequence1)

        pUniqueID = mUniqueID
        pSoftwareID = mSoftwareID

        If ret9 = 0 Then
            If pIsCreateRCKLIC1_DLLIfSuccess Then
                ' The file is rewritten only when the code differs from the one last read by
                ' M_GetActCode1FromRCKLIC1_DLL. The write depends only on the decode succeeding,
                ' since it comes before the identifier and software ID checks.
                If Not (g_ActivationCode1_ForTELTATRA = pActivationCode1) Then
                    LicenseKeys.AccessLicenseFile1(False, pActivationCode1, pActivationCodeFilePath)
                End If
            End If

            ' The software ID check runs after the identifier check, so a code that fails both
            ' returns -5, not -4.
            If LicenseHelper.MacAddress = mUniqueID Then
            Else
                ret9 = -4 'InValid Activation
            End If
            If g_SoftwareID = mSoftwareID Then
            Else
                ret9 = -5 'InValid Activation
            End If
        End If

        M_UnprotectAct1 = ret9


    End Function

    Public Function M_GetActCode1FromRCKLIC1_DLL(ByVal ActivationCodeFilePath As String) As String
        ' Caches the code read from the file so M_UnprotectAct1 can skip rewriting the same code
        ' to disk.
        g_ActivationCode1_ForTELTATRA = LicenseKeys.AccessLicenseFile1(True, "", ActivationCodeFilePath)
        M_GetActCode1FromRCKLIC1_DLL = g_ActivationCode1_ForTELTATRA
    End Function
#End Region
    '--------------------------------------------------------------------------

#Region "Verstion 2 Compatibilities"

    ''' <summary>
    ''' Version 2 MID: the caller's three extra letters are embedded in the code. The function
    ''' returns 0 on success, -1 when the extra text is not three characters and -2 when it is not
    ''' upper-case letters only; pMIDCode stays empty on either error.
    ''' </summary>
    Public Function P_GetMID2(ByRef pMIDCode As String, Optional ByVal pExtraCharacter As String = "AAA") As Int16
        pMIDCode = ""
        If Len(pExtraCharacter) <> 3 Then
            P_GetMID2 = -1
            Exit Function
        End If

        If Not LicenseKeys.HasOnlyUpperLetters(pExtraCharacter) Or InStr(pExtraCharacter, "-") > 0 Then
            P_GetMID2 = -2
            Exit Function
        End If

        Dim mProgramID2 As String, mSequence2 As String, GetMid22 As String
        Dim pMIDSD As String

        ' Uses its own seed setting, MIDSD2, so the version 2 seed is independent of the version 1
        ' seed.
        pMIDSD = LicenseHelper.AccessAppSetting("G", "MIDSD2", "")
        If Len(pMIDSD) = 2 Then
            If Not LicenseKeys.HasOnlyUpperLetters(pMIDSD) Then
                pMIDSD = ""
            End If
        Else
            pMIDSD = ""
        End If

        If pMIDSD = "" Then
            pMIDSD = LicenseKeys.RandomLetters()
            LicenseHelper.AccessAppSetting("S", "MIDSD2", pMIDSD)
        End If

        mProgramID2 = LicenseKeys.ScrambleString(False, g_ProgramID, "")
        mSequence2 = LicenseKeys.ScrambleString(False, g_Sequence, "")

        ' Like version 1, the MID binds the current hardware identifier and label, with the extra
        ' letters added to the key.
        GetMid22 = LicenseKeys.ComposeKeyWithPadding(mProgramID2, pMIDSD, LicenseHelper.MacAddress, LicenseHelper.HardwareLabel, g_SoftwareID, LicenseHelper.DefaultPrecision, mSequence2, pExtraCharacter)
        pMIDCode = PastDasIntoString(GetMid22, "5555", "")
        P_GetMID2 = 0
    End Function

    ''' <summary>
    ''' Decodes a version 2 MID, returning identifier, label, software ID and the embedded extra
    ''' letters through the ByRef arguments.
    ''' </summary>
    Public Function M_UnProtectMID2(ByVal pMIDCode2 As String, ByRef pUniqueID As String, ByRef pUniqueID_Type As BASEBORD_HDD_PROC_MAC_LABEL, ByRef pSoftwareID As Int16, ByRef pExtraCharacter As String) As Int16
        Dim returnCode5 As Int16, mProgramID1 As String
        Dim mSequence1 As String

        mProgramID1 = LicenseKeys.ScrambleString(False, g_ProgramID, "")
        mSequence1 = LicenseKeys.ScrambleString(False, g_Sequence, "")
        returnCode5 = LicenseKeys.ParseKey20(pMIDCode2, mProgramID1, pUniqueID, pUniqueID_Type, pSoftwareID, pExtraCharacter, LicenseHelper.DefaultPrecision, mSequence1)

        M_UnProtectMID2 = returnCode5

    End Function

    Public Function M_GetAct2(ByVal pMIDCode2 As String, Optional ByVal pExtraCharacter As String = "AAA") As String

        Dim ActivationCode2 As String, returnCode2 As Int16, mProgramID2 As String
        Dim mSequence2 As String, MidCode2 As String
        Dim SoftwareID2 As Int16
        Dim UniqueID2 As String = ""
        Dim ExtraCharacter2 As String = ""
        Dim UniqueID_Type2 As BASEBORD_HDD_PROC_MAC_LABEL

        ' Input errors are returned as text codes: "-4" for a length other than 3 and "-5" for a
        ' non-letter, for example "AB1" gives "-5". Decoder errors come back as their own numbers.
        If Len(pExtraCharacter) <> 3 Then
            M_GetAct2 = "-4"
            Exit Function
        End If

        If Not ((Mid(pExtraCharacter, 1, 1) >= "A" And Mid(pExtraCharacter, 1, 1) <= "Z") And _
                (Mid(pExtraCharacter, 2, 1) >= "A" And Mid(pExtraCharacter, 2, 1) <= "Z") And _
                (Mid(pExtraCharacter, 3, 1) >= "A" And Mid(pExtraCharacter, 3, 1) <= "Z")) Then
            M_GetAct2 = "-5"
            Exit Function
        End If

        mProgramID2 = LicenseKeys.ScrambleString(False, g_ProgramID, "")
        mSequence2 = LicenseKeys.ScrambleString(False, g_Sequence, "")

        returnCode2 = LicenseKeys.ParseKey20(pMIDCode2, mProgramID2, UniqueID2, UniqueID_Type2, SoftwareID2, ExtraCharacter2, LicenseHelper.DefaultPrecision, mSequence2)
        If returnCode2 <> 0 Then
            M_GetAct2 = Trim(Str(returnCode2))
            Exit Function
        End If

        ' The two-letter key mirrors version 1; the caller's extra letters, not those decoded from
        ' the MID, are passed on to the activation code.
        MidCode2 = LicenseKeys.DeriveTwoLetterCode(Microsoft.VisualBasic.Left(pMIDCode2, 2) & UniqueID2 & CStr(SoftwareID2))
        ActivationCode2 = LicenseKeys.ComposeKeyWithSuffix(mProgramID2, MidCode2, UniqueID2, SoftwareID2, pExtraCharacter, LicenseHelper.DefaultPrecision, mSequence2)

        M_GetAct2 = PastDasIntoString(ActivationCode2, "4555", "")

    End Function

    ''' <summary>
    ''' Version 2 counterpart of M_UnprotectAct1, with the extra letters decoded into
    ''' pExtraCharacter and the same -4 and -5 results.
    ''' </summary>
    Public Function M_UnprotectAct2(ByVal pActivationCode2 As String, ByRef pUniqueID As String, ByRef pSoftwareID As Int16, _
                                    ByRef pExtraCharacter As String, _
                                    ByVal pActivationCodeFilePath As String, _
                                    Optional ByRef pIsCreateRCKLIC2_DLLIfSuccess As Boolean = True) As Int16

        Dim mProgramID As String
        Dim mSequence As String
        Dim retL As Int16, SoftwareID7 As Int16
        Dim UniqueID7 As String = ""

        mProgramID = LicenseKeys.ScrambleString(False, g_ProgramID, "")
        mSequence = LicenseKeys.ScrambleString(False, g_Sequence, "")
        retL = LicenseKeys.ParseKey19(pActivationCode2, mProgramID, UniqueID7, SoftwareID7, pExtraCharacter, LicenseHelper.DefaultPrecision, mSequence)

        pUniqueID = UniqueID7
        pSoftwareID = SoftwareID7

        If retL = 0 Then
            If pIsCreateRCKLIC2_DLLIfSuccess Then
                ' As in version 1, the file write is skipped for the code last read from the file
                ' and happens before the machine and software ID checks.
                If Not (g_ActivationCode2_ForTELTATRA = pActivationCode2) Then
                    LicenseKeys.AccessLicenseFile2(False, pActivationCode2, pActivationCodeFilePath)
                End If
            End If

            If LicenseHelper.MacAddress = UniqueID7 Then
            Else
                retL = -4 'InValid Activation
            End If
            If g_SoftwareID = SoftwareID7 Then
            Else
                retL = -5 'InValid Activation
            End If
        End If
        M_UnprotectAct2 = retL

    End Function

    Public Function M_GetActCode2FromRCKLIC2_DLL(ByVal ActivationCodeFilePath As String) As String
        g_ActivationCode2_ForTELTATRA = LicenseKeys.AccessLicenseFile2(True, "", ActivationCodeFilePath)
        M_GetActCode2FromRCKLIC2_DLL = g_ActivationCode2_ForTELTATRA
    End Function


#End Region
    '--------------------------------------------------------------------------
#Region "Version 3 compatibility"

    ''' <summary>
    ''' Version 3 MID with exactly 20 upper-case extra letters; it returns -1 for a wrong length and
    ''' -2 for other characters, leaving pMIDCode empty.
    ''' </summary>
    Public Function P_GetMID3(ByRef pMIDCode As String, ByVal pExtraCharacter As String) As Int16
        pMIDCode = ""
        If Len(pExtraCharacter) <> 20 Then
            P_GetMID3 = -1
            Exit Function
        End If

        If Not LicenseKeys.HasOnlyUpperLetters(pExtraCharacter) Or InStr(pExtraCharacter, "-") > 0 Then
            P_GetMID3 = -2
            Exit Function
        End If

        Dim mProgramID3 As String, mSequence3 As String, GetMid33 As String
        Dim pMIDSD As String

        pMIDSD = LicenseHelper.AccessAppSetting("G", "MIDSD3", "")
        If Len(pMIDSD) = 2 Then
            If Not LicenseKeys.HasOnlyUpperLetters(pMIDSD) Then
                pMIDSD = ""
            End If
        Else
            pMIDSD = ""
        End If

        If pMIDSD = "" Then
            pMIDSD = LicenseKeys.RandomLetters()
            LicenseHelper.AccessAppSetting("S", "MIDSD3", pMIDSD)
        End If

        mProgramID3 = LicenseKeys.ScrambleString(False, g_ProgramID, "")
        mSequence3 = LicenseKeys.ScrambleString(False, g_Sequence, "")

        ' No hardware identifier is passed here, so a version 3 MID depends only on the seed,
        ' DefaultPrecision, software ID, sequence, program ID and extra letters.
        GetMid33 = LicenseKeys.ComposeTailKey(mProgramID3, pMIDSD, LicenseHelper.DefaultPrecision, g_SoftwareID, mSequence3, pExtraCharacter)
        pMIDCode = PastDasIntoString(GetMid33, "65555", "")
        P_GetMID3 = 0
    End Function

    ''' <summary>
    ''' Decodes a version 3 MID into the software ID and its 20 extra letters; there is no
    ''' identifier to return.
    ''' </summary>
    Public Function M_UnProtectMID3(ByVal pMIDCode As String, ByRef pSoftwareID As Int16, ByRef pExtraCharacter As String) As Int16
        Dim returnCode5 As Int16, mProgramID1 As String
        Dim mSequence1 As String

        mProgramID1 = LicenseKeys.ScrambleString(False, g_ProgramID, "")
        mSequence1 = LicenseKeys.ScrambleString(False, g_Sequence, "")
        returnCode5 = LicenseKeys.ParseKey26(pMIDCode, mProgramID1, pSoftwareID, pExtraCharacter, LicenseHelper.DefaultPrecision, mSequence1)

        M_UnProtectMID3 = returnCode5

    End Function

    Public Function M_GetAct3(ByVal pMIDCode As String, ByVal pExtraCharacter As String) As String

        Dim ActivationCode3 As String, MidCode3 As String
        Dim returnCode3 As Int16, mProgramID3 As String
        Dim SoftwareID3 As Int16
        Dim mSequence3 As String
        Dim ExtraCharacter3 As String

        If Len(pExtraCharacter) <> 20 Then
            M_GetAct3 = "-4"
            Exit Function
        End If

        If Not LicenseKeys.HasOnlyUpperLetters(pExtraCharacter) Or InStr(pExtraCharacter, "-") > 0 Then
            M_GetAct3 = "-5"
            Exit Function
        End If

        ExtraCharacter3 = ""
        mProgramID3 = LicenseKeys.ScrambleString(False, g_ProgramID, "")
        mSequence3 = LicenseKeys.ScrambleString(False, g_Sequence, "")

        ' The decoded extra letters are discarded; the activation uses the caller's
        ' pExtraCharacter.
        returnCode3 = LicenseKeys.ParseKey26(pMIDCode, mProgramID3, SoftwareID3, ExtraCharacter3, LicenseHelper.DefaultPrecision, mSequence3)
        If returnCode3 <> 0 Then
            M_GetAct3 = Trim(Str(returnCode3))
            Exit Function
        End If

        ' Without an identifier, the two-letter key comes only from the first two MID characters
        ' and the software ID.
        MidCode3 = LicenseKeys.DeriveTwoLetterCode(Microsoft.VisualBasic.Left(pMIDCode, 2) & CStr(SoftwareID3))
        ActivationCode3 = LicenseKeys.ComposeKey27(mProgramID3, MidCode3, SoftwareID3, pExtraCharacter, LicenseHelper.DefaultPrecision, mSequence3)

        M_GetAct3 = PastDasIntoString(ActivationCode3, "75555", "")

    End Function

    ''' <summary>
    ''' Version 3 activation check. Only the software ID is compared, and a mismatch gives -4
    ''' because there is no machine identifier to check.
    ''' </summary>
    Public Function M_UnprotectAct3(ByVal pActivationCode As String, ByRef pSoftwareID As Int16, _
                                    ByRef pExtraCharacter As String, _
                                    ByVal pActivationCodeFilePath As String, _
                                    Optional ByRef pIsCreateRCKLIC3_DLLIfSuccess As Boolean = True) As Int16


        Dim mProgramID3 As String
        Dim mSequence3 As String
        Dim retL As Int16, mSoftwareID As Int16


        mProgramID3 = LicenseKeys.ScrambleString(False, g_ProgramID, "")
        mSequence3 = LicenseKeys.ScrambleString(False, g_Sequence, "")

        retL = LicenseKeys.ParseKey27(pActivationCode, mProgramID3, mSoftwareID, pExtraCharacter, LicenseHelper.DefaultPrecision, mSequence3)

        pSoftwareID = mSoftwareID
        If retL = 0 Then
            If pIsCreateRCKLIC3_DLLIfSuccess Then
                If Not (g_ActivationCode3_ForTELTATRA = pActivationCode) Then
                    ' Dashes are stripped and the code is regrouped with the same pattern
                    ' M_GetAct3 uses, so the stored form matches a generated code however the
                    ' caller grouped it.
                    LicenseKeys.AccessLicenseFile(False, PastDasIntoString(Replace(pActivationCode, "-", ""), "75555", ""), pActivationCodeFilePath, 3, 31)
                End If
            End If

            If g_SoftwareID = mSoftwareID Then
            Else
                retL = -4 'InValid Activation
            End If
        End If
        M_UnprotectAct3 = retL

    End Function

    ''' <summary>
    ''' Reads the version 3 file with the same version number and length that M_UnprotectAct3
    ''' writes.
    ''' </summary>
    Public Function M_GetActCode3FromRCKLIC3_DLL(ByVal ActivationCodeFilePath As String) As String
        g_ActivationCode3_ForTELTATRA = LicenseKeys.AccessLicenseFile(True, "", ActivationCodeFilePath, 3, 31)
        M_GetActCode3FromRCKLIC3_DLL = g_ActivationCode3_ForTELTATRA
    End Function

#End Region
    '--------------------------------------------------------------------------


#Region "Version 4 Compatibility"

    ''' <summary>
    ''' The width arrives as a string and is compared with the length through implicit conversion,
    ''' so "8" requires exactly eight extra letters.
    ''' </summary>
    Public Function P_GetMID4(ByRef pMIDCode As String, ByVal pExtraCharacter As String, ByVal pExtraCharacterWidth As String) As Int16
        pMIDCode = ""
        If Len(pExtraCharacter) <> pExtraCharacterWidth Then
            P_GetMID4 = -1
            Exit Function
        End If


        If Not LicenseKeys.HasOnlyUpperLetters(pExtraCharacter) Or InStr(pExtraCharacter, "-") > 0 Then
            P_GetMID4 = -2
            Exit Function
        End If


        Dim MyMid1 As String
        Dim returnCode5 As Int32
        Dim mProgramID4 As String, mSequence4 As String
        Dim pMIDSD As String

        pMIDSD = LicenseHelper.AccessAppSetting("G", "MIDSD4", "")
        If Len(pMIDSD) = 2 Then
            If Not LicenseKeys.HasOnlyUpperLetters(pMIDSD) Then
                pMIDSD = ""
            End If
        Else
            pMIDSD = ""
        End If

        If pMIDSD = "" Then
            pMIDSD = LicenseKeys.RandomLetters()
            LicenseHelper.AccessAppSetting("S", "MIDSD4", pMIDSD)
        End If

        mProgramID4 = LicenseKeys.ScrambleString(False, g_ProgramID, "")
        mSequence4 = LicenseKeys.ScrambleString(False, g_Sequence, "")

        ' The builder reports its own errors through returnCode5; -1 becomes -3 and -2 becomes -4
        ' here. Unlike the other versions, the result is returned without regrouping by
        ' PastDasIntoString.
        MyMid1 = LicenseKeys.ComposeFixedWidthKey(mProgramID4, pMIDSD, LicenseHelper.DefaultPrecision, g_SoftwareID, mSequence4, pExtraCharacter, CInt(pExtraCharacterWidth), returnCode5)

        pMIDCode = MyMid1
        If returnCode5 = 0 Then
            P_GetMID4 = 0
        Else
            If returnCode5 = -1 Then P_GetMID4 = -3
            If returnCode5 = -2 Then P_GetMID4 = -4
        End If

    End Function

    ''' <summary>
    ''' The width of the extra letters is returned through pExtraCharacterWidth along with the
    ''' software ID and letters.
    ''' </summary>
    Public Function M_UnProtectMID4(ByVal pMIDCode As String, ByRef pSoftwareID As Int16, ByRef pExtraCharacter As String, ByRef pExtraCharacterWidth As Int32) As Int16
        Dim returnCode5 As Int16, mProgramID As String
        Dim mSequence As String

        mProgramID = LicenseKeys.ScrambleString(False, g_ProgramID, "")
        mSequence = LicenseKeys.ScrambleString(False, g_Sequence, "")
        returnCode5 = LicenseKeys.ParseFixedWidthKey(pMIDCode, mProgramID, pSoftwareID, pExtraCharacter, pExtraCharacterWidth, LicenseHelper.DefaultPrecision, mSequence)

        M_UnProtectMID4 = returnCode5

    End Function

    ''' <summary>
    ''' The MID width tells the decoder how many extra letters the MID holds, while the activation
    ''' width and letters shape the new code; each can differ from the other.
    ''' </summary>
    Public Function M_GetAct4(ByVal pMIDCode As String, ByVal pMIDExtraCharacterWidth As Int32, _
                       ByVal pActExtraCharacter As String, ByVal pActExtraCharacterWidth As Int32) As String

        Dim returnCode3 As Int16, returnCode4 As String, returnCode5 As Int32
        Dim mProgramID4 As String, MidCode4 As String
        Dim SoftwareID4 As Int16
        Dim mSequence4 As String
        Dim ExtraCharacter4 As String

        ' Input errors are returned as "-4" and "-5", decoder errors as their own numbers, and
        ' builder errors as "-6" or "-7".
        If Len(pActExtraCharacter) <> pActExtraCharacterWidth Then
            M_GetAct4 = "-4"
            Exit Function
        End If


        If Not LicenseKeys.HasOnlyUpperLetters(pActExtraCharacter) Or InStr(pActExtraCharacter, "-") > 0 Then
            M_GetAct4 = "-5"
            Exit Function
        End If

        ExtraCharacter4 = ""
        mProgramID4 = LicenseKeys.ScrambleString(False, g_ProgramID, "")
        mSequence4 = LicenseKeys.ScrambleString(False, g_Sequence, "")

        returnCode3 = LicenseKeys.ParseFixedWidthKey(pMIDCode, mProgramID4, SoftwareID4, ExtraCharacter4, pMIDExtraCharacterWidth, LicenseHelper.DefaultPrecision, mSequence4)
        If returnCode3 <> 0 Then
            Return Trim(Str(returnCode3))
        End If

        ' The activation is keyed on the first two MID characters, read back through the sequence
        ' to letters, reversed. For example, under the plain alphabet a MID starting "QX" gives "XQ".
        MidCode4 = StrReverse(LicenseKeys.SubstituteLetters(False, Mid(pMIDCode, 1, 2), mSequence4))
        ' A builder failure replaces the returned text with an error code; other non-zero builder
        ' results leave returnCode4 unchanged.
        returnCode4 = LicenseKeys.ComposeSegmentKey(mProgramID4, MidCode4, SoftwareID4, pActExtraCharacter, pActExtraCharacterWidth, LicenseHelper.DefaultPrecision, mSequence4, returnCode5)
        If returnCode5 <> 0 Then
            If returnCode5 = -1 Then returnCode4 = "-6"
            If returnCode5 = -2 Then returnCode4 = "-7"
        End If
        Return returnCode4
    End Function

    ''' <summary>
    ''' Version 4 activation check; as in version 3, only the software ID is compared, and a
    ''' mismatch returns -4.
    ''' </summary>
    Public Function M_UnprotectAct4(ByVal pActivationCode As String, ByRef pSoftwareID As Int16, _
                                    ByRef pExtraCharacter As String, ByVal pExtraCharacterWidth As Int32, _
                                    ByVal pActivationCodeFilePath As String, _
                                    Optional ByRef pIsCreateRCKLIC4_DLLIfSuccess As Boolean = True) As Int16


        Dim retL As Int16, mSoftwareID As Int16, mProgramID4 As String, mSequence4 As String


        mProgramID4 = LicenseKeys.ScrambleString(False, g_ProgramID, "")
        mSequence4 = LicenseKeys.ScrambleString(False, g_Sequence, "")

        retL = LicenseKeys.ParseSegmentedKey(pActivationCode, mProgramID4, mSoftwareID, pExtraCharacter, pExtraCharacterWidth, LicenseHelper.DefaultPrecision, mSequence4)

        pSoftwareID = mSoftwareID
        If retL = 0 Then
            If pIsCreateRCKLIC4_DLLIfSuccess Then
                If Not (g_ActivationCode4_ForTELTATRA = pActivationCode) Then
                    ' The stored length is taken from the dash-free code, so
                    ' M_GetActCode4FromRCKLIC4_DLL must be given the same width to read it back.
                    LicenseKeys.AccessLicenseFile(False, Replace(pActivationCode, "-", ""), pActivationCodeFilePath, 4, Len(Replace(pActivationCode, "-", "")))
                End If
            End If

            If g_SoftwareID = mSoftwareID Then
            Else
                retL = -4 'InValid Activation
            End If
        End If
        M_UnprotectAct4 = retL

    End Function

    ''' <summary>
    ''' The caller supplies the code width because version 4 codes have no fixed length.
    ''' </summary>
    Public Function M_GetActCode4FromRCKLIC4_DLL(ByVal ActivationCodeFilePath As String, ByVal ActivationCodeWidth As Int32) As String
        g_ActivationCode4_ForTELTATRA = LicenseKeys.AccessLicenseFile(True, "", ActivationCodeFilePath, 4, ActivationCodeWidth)
        M_GetActCode4FromRCKLIC4_DLL = g_ActivationCode4_ForTELTATRA
    End Function


#End Region

#Region "Other Copy Controler Fynction"

    Public Function M_GetMacAddress() As String
        M_GetMacAddress = HardwareInfo.GetMacAddress()
    End Function
    Public Function M_GetMotherBoardSerialNo() As String
        M_GetMotherBoardSerialNo = HardwareInfo.GetBaseBoardSerial()
    End Function

    Public Function M_GetHDDDSerialNo(ByRef Ret_IDE_DRIVE_NUMBER As Int16, ByRef Ret_HDDModuleNo As String) As String
        Dim MySecondVer As Boolean = False
        Dim HDDSerialNoCollection1 As ArrayList = Nothing
        ' The HDD serial is read with the second-version option off and no collection; this
        ' wrapper does not fill either ByRef argument.
        Return HardwareInfo.GetHddSerial(MySecondVer, HDDSerialNoCollection1)

    End Function

    Public Function M_GetProcessorId() As String
        M_GetProcessorId = HardwareInfo.GetProcessorId()
    End Function

    Public Function M_GetHDDLabelNo(ByRef HDD_Drive1 As HDD_Drive) As String
        ' The enum value is turned into a drive letter with Chr, so a member valued 67 would query
        ' "C:".
        Return DiskLabel.GetHddLabel(Chr(HDD_Drive1) + ":")
    End Function

    Public Function M_GetHDDDSerialNoForSpecificDrive(ByVal Ret_IDE_DRIVE_NUMBER As IDE_DRIVE_NUMBER, ByRef Ret_HDDModuleNo As String) As String
        M_GetHDDDSerialNoForSpecificDrive = ""
    End Function


#End Region

    '---------------------------------------------------------------------------
#Region "Assign Variable Part of Activation"
    Private Sub AttachEvents()
        Initialization()
    End Sub

    Private Sub DetachEvents()
    End Sub

    Private Sub SetSoftware_ID_For_Type()
        ' Captured through the property before Initialization can reset g_SoftwareID to the demo
        ' value, so the configured ID survives for ReadModeCopy.
        g_SoftwareID_ForTELTATRA = P_SoftwareID

        Initialization()
    End Sub

    'Checks the activation and falls back to the demo setting when it is not valid
    Private Sub Initialization()
        Dim MyStr1 As String
        Dim MyStr2 As String
        Dim ret As Boolean = False

        MyStr1 = ""
        MyStr2 = ""

        ' Replaces the time-based radix from the constructor with a fixed value so codes built
        ' after Load are repeatable.
        LicenseHelper.DefaultRadix = 240201

        ' The identifier must be current before the MID is generated and validated below.
        Prepare_UniqueID()

        ' Empty codes are filled in priority order: a generated MID, then the saved MYACT setting,
        ' then the license file.
        If MyMidCode = "" Then MyMidCode = GenMidCK()
        If MyActCode = "" Then MyActCode = LicenseHelper.AccessAppSetting("G", "MYACT", "")
        If MyActCode = "" Then MyActCode = LicenseHelper.ReadOrWriteLicenseFile(True, "", False)
        ' A failed first check retries once with a freshly generated MID and reloaded activation,
        ' since a MID held in LicenseHelper may no longer match this machine.
        If Not MyMidCalcul() Then
            'then new Mid for activation(below) generated
            MyMidCode = GenMidCK()
            MyActCode = LicenseHelper.AccessAppSetting("G", "MYACT", "")
            If MyActCode = "" Then MyActCode = LicenseHelper.ReadOrWriteLicenseFile(True, "", False)

            ret = MyMidCalcul()
        Else
            'for Check activation of customer
            ret = True
        End If


        ' On failure the demo screen is shown and the demo ID, sequence and software ID 1 are
        ' loaded. DefaultPrecision is not changed here, unlike the demo path in ReadModeCopy.
        If Not ret Then
            Dim frmDemoScreen1 As FrmDemoScreen
            frmDemoScreen1 = New FrmDemoScreen
            frmDemoScreen1.lblCopyControlerVer.Text = g_CaptionString
            frmDemoScreen1.ShowDialog()
            g_SoftwareID = 1  'Default Setting of in Soft in Demo Software in case of Invalid Activation

            g_ProgramID = LicenseKeys.ScrambleString(True, "0123456789ABCDEF01234567", "")
            g_Sequence = LicenseKeys.ScrambleString(True, "ABCDEFGHIJKLMNOPQRSTUVWXYZ", "")
        Else
            ' With a valid activation, missing values get defaults: a generated seed string for
            ' the program ID and the plain alphabet for the sequence.
            If g_ProgramID = "" Then
                g_ProgramID = LicenseKeys.ScrambleString(True, LicenseKeys.GenerateSeedString(0), "")
            End If

            If g_Sequence = "" Then
                g_Sequence = LicenseKeys.ScrambleString(True, "ABCDEFGHIJKLMNOPQRSTUVWXYZ", "")
            End If
        End If

    End Sub

    '------------------------------------------------------------------
    Private Sub ReadModeCopy()
        Dim MID21 As String, MID311 As String
        Dim ActCodeErrorMsg1 As String = ""
        Dim MID211 As String = ""

        ' The design-host check always starts from a fresh MID, while the activation comes from
        ' the saved setting or the license file.
        MyMidCode = GenMidCK()
        MyActCode = LicenseHelper.AccessAppSetting("G", "MYACT", "")
        If MyActCode = "" Then MyActCode = LicenseHelper.ReadOrWriteLicenseFile(True, "", False)

        Dim frmMidCode1 As MidCodeForm
        If Not MyMidCalcul() Then
            'To Make New Mid for (generated activation)
            MyActCode = ""
            frmMidCode1 = New MidCodeForm
            frmMidCode1.lblCopyControlerVer.Text = g_CaptionString
            frmMidCode1.ShowDialog()
            frmMidCode1.Dispose()
            frmMidCode1 = Nothing

            If Not MyMidCalcul() Then
                ' in demo copy 
                g_SoftwareID = 1
                ' Setting DefaultPrecision to 100 puts all properties into demo mode. The
                ' assignments below pass the demo values, which already match the stored ones,
                ' through the setters.
                LicenseHelper.DefaultPrecision = 100

                g_ProgramID = LicenseKeys.ScrambleString(True, "0123456789ABCDEF01234567", "")
                g_Sequence = LicenseKeys.ScrambleString(True, "ABCDEFGHIJKLMNOPQRSTUVWXYZ", "")

                P_SoftwareID = g_SoftwareID
                P_ProgramID = LicenseKeys.ScrambleString(False, g_ProgramID, "")
                P_Sequence = LicenseKeys.ScrambleString(False, g_Sequence, "")
            End If

            If LicenseHelper.DefaultPrecision <> 100 Then
                MID21 = ""
                MID311 = ""

                If g_ProgramID = "" Then
                    g_ProgramID = LicenseKeys.ScrambleString(True, LicenseKeys.GenerateSeedString(0), "")
                End If

                If g_Sequence = "" Then
                    MsgBox("Invalid Sequence no exe may trace by other user", MsgBoxStyle.Critical, g_CaptionString)
                    g_Sequence = LicenseKeys.ScrambleString(True, "ABCDEFGHIJKLMNOPQRSTUVWXYZ", "")
                End If

                ' Restores the software ID captured before Initialization, which may have reset it
                ' to 1.
                g_SoftwareID = g_SoftwareID_ForTELTATRA
            End If
        End If

        ' Runs on every path, so an invalid stored sequence, even one from a valid activation, is
        ' reset to the plain alphabet after a message.
        If LicenseKeys.ValidateCharacters(LicenseKeys.ScrambleString(False, g_Sequence, "")) <> 0 Then
            MsgBox("Invalid Sequence No " + LicenseKeys.ScrambleString(False, g_Sequence, ""), MsgBoxStyle.OkOnly, g_CaptionString)
            g_Sequence = LicenseKeys.ScrambleString(True, "ABCDEFGHIJKLMNOPQRSTUVWXYZ", "")
        End If

        ' With a valid activation the code is saved to both the MYACT setting and the license
        ' file, and the values go back through the setters, which now validate because
        ' IsFormLoaded is True.
        If LicenseHelper.DefaultPrecision <> 100 Then
            LicenseHelper.AccessAppSetting("S", "MYACT", MyActCode)
            LicenseHelper.ReadOrWriteLicenseFile(False, MyActCode, True)
            P_SoftwareID = g_SoftwareID
            P_ProgramID = LicenseKeys.ScrambleString(False, g_ProgramID, "")
            P_Sequence = LicenseKeys.ScrambleString(False, g_Sequence, "")
        End If

        ' Self-assignment runs the unique ID setters so the identifier, seed state and change
        ' events reflect the final mode.
        G_UniqueID_Is1 = g_UniqueID_Is
        G_UniqueID1 = g_UniqueID

        MyMidCode = LicenseHelper.LastErrorMessage
        MyActCode = LicenseHelper.LastWarningMessage


    End Sub

    ''' <summary>
    ''' Stores the chosen identifier in LicenseHelper.MacAddress, and its label through the ByRef
    ''' HardwareLabel argument, for every later MID and activation check.
    ''' </summary>
    Private Sub Prepare_UniqueID()
        If g_UniqueID_Is = AUTO_MANUAL.E_AUTO_SEEK Then
            LicenseHelper.MacAddress = LicenseHelper.GetHardwareIdentifier(AUTO_BASEBORD_HDD_PROC_MAC.E_AUTOSEEK, LicenseHelper.HardwareLabel)
        Else
            ' In manual mode a source reported by DetectSelectionMode takes precedence over
            ' g_UniqueID. For example, a detected disk source wins even if g_UniqueID names the
            ' processor, and g_UniqueID is used only when detection returns E_AUTOSEEK.
            Dim UniqueIDType As AUTO_BASEBORD_HDD_PROC_MAC = LicenseHelper.DetectSelectionMode()
            If UniqueIDType <> AUTO_BASEBORD_HDD_PROC_MAC.E_AUTOSEEK Then
                LicenseHelper.MacAddress = LicenseHelper.GetHardwareIdentifier(UniqueIDType, LicenseHelper.HardwareLabel)
            Else
                LicenseHelper.MacAddress = LicenseHelper.GetHardwareIdentifier(g_UniqueID, LicenseHelper.HardwareLabel)
            End If
            ' An identifier of NotFoundToken from an explicitly chosen or detected source is
            ' replaced by an auto-seek read. When both sources are already auto-seek there is
            ' nothing else to try, so the value is kept.
            If LicenseHelper.MacAddress = LicenseHelper.NotFoundToken And (UniqueIDType <> AUTO_BASEBORD_HDD_PROC_MAC.E_AUTOSEEK Or g_UniqueID <> AUTO_BASEBORD_HDD_PROC_MAC.E_AUTOSEEK) Then
                LicenseHelper.MacAddress = LicenseHelper.GetHardwareIdentifier(AUTO_BASEBORD_HDD_PROC_MAC.E_AUTOSEEK, LicenseHelper.HardwareLabel)
            End If
        End If
    End Sub

#End Region

    Public Function IsDesignmode1() As Boolean
        Dim CurProcess1 As Process
        CurProcess1 = Process.GetCurrentProcess()
        ' Compares the upper-cased, trimmed process name with "DEVENV", so the check depends only
        ' on the host executable's name.
        IsDesignmode1 = (CurProcess1.ProcessName.ToUpper().Trim() = "DEVENV")
        CurProcess1.Dispose()
    End Function

    ''' <summary>
    ''' Clearing the MIDSD4 setting makes the next P_GetMID4 call create and save a new seed, so
    ''' later version 4 MIDs differ from earlier ones.
    ''' </summary>
    Public Function ResetMIDCode4()
        'To make MID 0
        LicenseHelper.AccessAppSetting("S", "MIDSD4", "")
    End Function


End Class
End Namespace
