Module ULTRA

'##############################
'#  ULTRA return values
'##############################
Public UltraReturnValue As Short
Public UltraReturnString As String   'Additional description of incorrect return values
Public AbortUltraRun As Boolean  'Becomes True as soon as Abort button is clicked during encoding/decoding


'##############################
'#  Progress update values
'##############################
Const PROGRESS_CALCFREQ As Short = 3    'How much of the progress routine is the process of calculating character frequency?
Const PROGRESS_CALCCRC As Short = 3     'How much of the progress routine is the process of calculating checksum ?
Const PROGRESS_ENCHUFF As Short = 44    'How much of the progress routine is the actual Huffman encoding?
Const PROGRESS_DECHUFF As Short = 45    'How much of the progress routine is the actual Huffman decoding?
Const PROGRESS_CHECKCRC As Short = 5    'How much of the progress routine is the process of checking checksum ?
Const PROGRESS_ENCRYPT As Short = 50    'How much of the progress routine is the actual UCC encryption?
Const PROGRESS_DECRYPT As Short = 50    'How much of the progress routine is the actual UCC decryption
Dim CurrProgresValue As Short  'Holds the current progress value (percentage)

'##############################
'#  Identification strings
'##############################
Const FILE_VERSION As String = "= UCC ULTRA v1.0.3 © IXRIVIA ="   'The identification string for encrypted files
Const TEXT_BEGIN As String = "--- BEGIN ULTRA MESSAGE ---"        'The begin string for encrypted text
Const TEXT_VERSION As String = "Version: ULTRA v1.0.3"            'The version string for encrypted text
Const TEXT_END As String = "--- END OF MESSAGE ---"                'The end string for encrypted text
Const TEXT_MAXPERLINE As Short = 60                               'Maximum length of each line in an encoded text

'##############################
'#  Session key state
'##############################
Dim S1 As Short
Dim P1 As Short
Dim P2 As Short
Dim S2 As Short
Dim S3 As Short
Dim P3 As Short
Dim FEEDBACK As Byte

'####################
'#  Random seed feed
'####################
Dim SeedString As String

Const PR1 As Short = 463
Const PR2 As Short = 251
Const PR3 As Short = 181

Dim FileErrDescription As String

Dim K1(PR1 - 1) As Short
Dim K2(PR2 - 1) As Short
Dim K3(PR3 - 1) As Short
Dim aDecTab(255) As Short
Dim aEncTab(63) As Byte

'################################################################################################
'#  UltraFile:
'#  Tries to determine whether a file is an UCC file or not and calls the proper function.
'#
'#    Source: Name of the source file
'#    Target: Name of the destination file (may be the same as Source)
'#       Key: En-/decrypton key
'#       PCC: Personal Crypto Code
'################################################################################################
Function UltraFile(ByVal Source As String, ByVal Target As String, ByRef Key As String, ByRef PCC As String) As String
    UltraReturnValue = 0
    UltraReturnString = ""
    FileErrDescription = ""

    If IsValidKey(Key) = False Then
        'Key is too short/repeating
        UltraReturnValue = 3
    ElseIf FileExist(Source) = False Then
        'Source file not found
        UltraReturnValue = 4
    ElseIf FileLen(Source) < 1 Then
        'Source file is empty
        UltraReturnValue = 6
    Else
        Select Case CheckUltraFile(Source)
            Case 0
                'Non-UCC file
                UltraFile = EncodeFile(Source, Target, Key, PCC)
            Case 1
                'UCC file
                UltraFile = DecodeFile(Source, Target, Key, PCC)
            Case 2
                'Corrupt file?
                UltraReturnValue = 20
        End Select
    End If

    SetReturnString
    If UltraReturnValue <> 0 Then UltraFile = Source
End Function


'################################################################################################
'#  UltraText:
'#  Tries to determine whether a text is an UCC text or not and calls the proper function.
'#
'#  aText: The text to encrypt or decrypt
'#    Key: En-/decrypton key
'#    PCC: Personal Crypto Code
'################################################################################################
Public Function UltraText(ByVal aText As String, ByRef Key As String, ByRef PCC As String) As String
    Dim TrimmedText As String
    UltraReturnValue = 0
    UltraReturnString = ""
    FileErrDescription = ""
    TrimmedText = TrimText(aText)

    If TrimmedText = "" Then
        'No text
        UltraReturnValue = 1
    ElseIf IsValidKey(Key) = False Then
        'Key is too short/repeating
        UltraReturnValue = 3
    Else
        Select Case CheckUltraText(TrimmedText)
            Case 0
                'Non-UCC text
                UltraText = EncodeString(TrimmedText, Key, PCC)
            Case 1
                'UCC text
                UltraText = DecodeString(TrimmedText, Key, PCC)
            Case 2
                'Corrupt text
                UltraReturnValue = 10
            Case 3
                UltraReturnValue = 30
        End Select
    End If

    SetReturnString
    If UltraReturnValue <> 0 Then UltraText = aText
End Function

Private Sub UpdateStatus(ByVal sngPercent As Single)
    'Draw the percentage as a bar from the left of picProgress, in its ForeColor
    Dim Bar As Bitmap, OldBar As Image
    With Form1.picProgress
        Bar = New Bitmap(.ClientSize.Width, .ClientSize.Height)
        Using Canvas As Graphics = Graphics.FromImage(Bar), Brush As New SolidBrush(.ForeColor)
            Canvas.Clear(.BackColor)
            Canvas.FillRectangle(Brush, 0, 0, CInt(.ClientSize.Width * sngPercent / 100), .ClientSize.Height)
        End Using
        OldBar = .Image
        .Image = Bar
        If OldBar IsNot Nothing Then OldBar.Dispose()
        .Refresh()  'Draw at once: the loops only call DoEvents now and then
    End With
End Sub

'################################################################################################
'#  SetKey:
'#  Sets the key to be used both for encryption and decryption
'#
'#    aKey: Key to use for en-/decrypton
'#    aPCC: Personal Crypto Code to use for en-/decrypton
'################################################################################################
Public Sub SetKey(ByVal aKey As String, ByVal aPCC As String)
    Dim I, J As Integer
    Dim KeyBytes() As Byte, PCCBytes() As Byte
    Dim T1(0 To 16) As Byte
    Dim T2(0 To 22) As Byte
    Dim KeyLen As Integer
    Dim PCCLen As Short
    Dim Temp As Short

    'Prepare first session key 1
    KeyLen = Len(aKey)
    KeyBytes = System.Text.Encoding.GetEncoding(1252).GetBytes(aKey)  'Convert key into bytes

    For I = 0 To PR1 - 1
        K1(I) = I
    Next I
    P1 = 0 : S1 = 0

    For I = 0 To PR1 - 1
        J = (J + K1(I) + KeyBytes(I Mod KeyLen)) Mod PR1
        Temp = K1(I) : K1(I) = K1(J) : K1(J) = Temp
    Next I

    For I = 0 To PR1 - 1
        T1(I Mod 17) = T1(I Mod 17) Xor (K1(I) And 255)
    Next I

    'Prepare second session key 2
    For I = 0 To PR2 - 1
        K2(I) = I
    Next I
    P2 = 0 : S2 = 0

    For I = 0 To PR2 - 1
        J = (J + K2(I) + T1(I Mod 17)) Mod PR2
        Temp = K2(I) : K2(I) = K2(J) : K2(J) = Temp
    Next I

    For I = 0 To PR2 - 1
        T2(I Mod 23) = T2(I Mod 23) Xor (K2(I) And 255)
    Next I

    'Alter session key 2 with personal crypto code
    PCCLen = Len(aPCC)
    PCCBytes = System.Text.Encoding.GetEncoding(1252).GetBytes(aPCC)  'Convert PCC into bytes
    If PCCLen > 0 Then
        For I = 0 To 22
            T2(I) = T2(I) Xor PCCBytes(I Mod PCCLen)
        Next I
    End If

    'Prepare third session key 3
    For I = 0 To PR3 - 1
        K3(I) = I
    Next I
    S2 = 0 : P2 = 0

    For I = 0 To PR3 - 1
        J = (J + K3(I) + T2(I Mod 23)) Mod PR3
        Temp = K3(I) : K3(I) = K3(J) : K3(J) = Temp
    Next I

    S3 = 0 : P3 = 0
    FEEDBACK = 0

    'Clear memory from sensitive info
    aKey = "" : aPCC = ""
End Sub

'#################################################################
'#  EncodeByte:
'#  A One-Time-Pad function.
'#################################################################
Private Function EncodeByte(ByRef aByte As Byte) As Byte
    EncodeByte = aByte Xor FnULTRA(FEEDBACK)
    FEEDBACK = EncodeByte
End Function

'#################################################################
'#  DecodeByte:
'#  A One-Time-Pad function.
'#################################################################
Private Function DecodeByte(ByRef aByte As Byte) As Byte
    Dim CodedByte As Byte

    CodedByte = aByte
    DecodeByte = aByte Xor FnULTRA(FEEDBACK)
    FEEDBACK = CodedByte
End Function

'#################################################################
'#  EncodeByteArray:
'#  Encodes a bytearray
'#################################################################
Public Sub EncodeByteArray(ByRef byteArray() As Byte)
    Dim MaxLen, I As Integer
    Dim ProgressRefresh As Short, CurrProgress As Short
    ProgressRefresh = 5000  'the frequency of progress updates
    MaxLen = UBound(byteArray)

    For I = 0 To MaxLen
        byteArray(I) = EncodeByte(byteArray(I))

        If (I Mod ProgressRefresh) = 0 Then
            'Update progress and poll for Abort click
            System.Windows.Forms.Application.DoEvents()
            If AbortUltraRun = True Then
                Exit Sub
            End If
            'Must match the progress ratio settings at the begnning of this module
            CurrProgress = CInt(I / MaxLen * PROGRESS_ENCRYPT + PROGRESS_CALCFREQ + PROGRESS_CALCCRC + PROGRESS_ENCHUFF)
            If CurrProgress <> CurrProgresValue Then
                CurrProgresValue = CurrProgress
                UpdateStatus(CurrProgresValue)
            End If
        End If
    Next
End Sub

'#################################################################
'#  DecodeByteArray:
'#  Decodes a bytearray
'#################################################################
Public Sub DecodeByteArray(ByRef byteArray() As Byte)
    Dim MaxLen, I As Integer
    Dim ProgressRefresh As Short, CurrProgress As Short
    ProgressRefresh = 5000
    MaxLen = UBound(byteArray)

    For I = 0 To MaxLen
        byteArray(I) = DecodeByte(byteArray(I))

        If (I Mod ProgressRefresh) = 0 Then
            'Update progress and poll for Abort click
            System.Windows.Forms.Application.DoEvents()
            If AbortUltraRun = True Then
                Exit Sub
            End If
            'Must match the progress ratio settings at the begnning of this module
            CurrProgress = CInt(I / MaxLen * PROGRESS_DECRYPT)
            If CurrProgress <> CurrProgresValue Then
                CurrProgresValue = CurrProgress
                UpdateStatus(CurrProgresValue)
            End If
        End If
    Next
End Sub

'#################################################################
'#  FnUltra:
'#  Returns a byte used in the encryption algorithm
'#################################################################
Private Function FnULTRA(ByRef FB As Byte) As Byte
    Dim TempValue1 As Byte, TempValue2, TempValue3 As Short
    Dim Temp As Short

    P1 = (P1 + 1) Mod PR1
    S1 = (S1 + K1(P1) + FB) Mod PR1
    Temp = K1(P1) : K1(P1) = K1(S1) : K1(S1) = Temp
    TempValue1 = K1((K1(P1) + K1(S1)) Mod PR1) Mod 256

    P2 = (P2 + 1) Mod PR2
    S2 = (S2 + K2(P2) + TempValue1) Mod PR2
    Temp = K2(P2) : K2(P2) = K2(S2) : K2(S2) = Temp
    TempValue2 = K2((K2(P2) + K2(S2)) Mod PR2) Mod 256

    P3 = (P3 + 1) Mod PR3
    S3 = (S3 + K3(P3) + TempValue2) Mod PR3
    Temp = K3(P3) : K3(P3) = K3(S3) : K3(S3) = Temp
    TempValue3 = K3((K3(P3) + K3(S3)) Mod PR3) Mod 256

    FnULTRA = (TempValue1 + TempValue2 + TempValue3) Mod 256
End Function

'################################################################################################
'#  EncodeFile:
'#  Encodes/Compresses and encrypts a file into a SourceFile.UCC file in TargetFile directory.
'#
'#  SourceFile: File to encrypt (name of file and path
'#  TargetFile: Destination file (may be the same as SourceFile)
'#         Key: Encryption key
'#         PCC: Personal Crypto Code
'################################################################################################
Private Function EncodeFile(ByVal SourceFile As String, ByVal TargetFile As String, ByVal Key As String, ByVal PCC As String) As String
    Dim fopen As Short, FileContent As Byte(), FileName As String
    Dim FileSize, I As Integer
    Dim bytCRC_1, bytCRC_2 As Byte  'CRC checksum values
    Dim Extension As String
    Dim ProgressRefresh As Short, CurrProgress As Short
    Dim FileIdentBytes() As Byte
    ProgressRefresh = 5000  'the frequency of progress updates
    AbortUltraRun = False

    On Error GoTo ErrExit
    fopen = FreeFile()

    'Read file into bytearray
    System.Windows.Forms.Cursor.Current = System.Windows.Forms.Cursors.WaitCursor
    FileOpen(fopen, SourceFile, OpenMode.Binary)
    ReDim FileContent(LOF(fopen) - 1)
    FileGet(fopen, FileContent)
    FileClose(fopen)
    System.Windows.Forms.Cursor.Current = System.Windows.Forms.Cursors.Default
    CurrProgresValue = 0

    'Huffman encode bytes
    HuffEncodeByte(FileContent, UBound(FileContent) + 1)
    If AbortUltraRun = True Then GoTo NoWritingToFile

    FileIdentBytes = System.Text.Encoding.GetEncoding(1252).GetBytes(FILE_VERSION)

    'Prepare filename and extension for encoding
    FileName = RandomDummy()
    bytCRC_1 = Asc(Mid(FileName, Len(FileName) - 1, 1))
    bytCRC_2 = Asc(Mid(FileName, Len(FileName), 1))
    Extension = GetFileExt(SourceFile)
    FileName = FileName & Extension & vbNullChar

    'Set key for algo and encode filename string
    SetKey(Key, PCC)
    Dim FileNameBytes() As Byte
    FileNameBytes = System.Text.Encoding.GetEncoding(1252).GetBytes(FileName)
    For I = 0 To UBound(FileNameBytes)
        FileNameBytes(I) = EncodeByte(FileNameBytes(I))
    Next

    'Encode file data in one byte at a time
    FileSize = UBound(FileContent)
    For I = 0 To FileSize
        FileContent(I) = EncodeByte(FileContent(I))

        If (I Mod ProgressRefresh) = 0 Then
            'Update progress and poll for Abort click
            System.Windows.Forms.Application.DoEvents()
            If AbortUltraRun = True Then Exit For
            'Must match the progress ratio settings at the begnning of this module
            CurrProgress = CInt(I / FileSize * PROGRESS_ENCRYPT + PROGRESS_CALCFREQ + PROGRESS_CALCCRC + PROGRESS_ENCHUFF)
            If CurrProgress <> CurrProgresValue Then
                CurrProgresValue = CurrProgress
                UpdateStatus(CurrProgresValue)
            End If
        End If
    Next

    If AbortUltraRun = True Then GoTo NoWritingToFile

    'Encode the two checksum bytes
    bytCRC_1 = EncodeByte(bytCRC_1)
    bytCRC_2 = EncodeByte(bytCRC_2)

    'Prepare target file
    On Error GoTo ErrExit2
    EncodeFile = CutFileExt(TargetFile) & ".ucc"
    'Delete file if already exists
    If FileExist(EncodeFile) Then Kill(EncodeFile)

    'Create the encoded output file
    System.Windows.Forms.Cursor.Current = System.Windows.Forms.Cursors.WaitCursor
    FileOpen(fopen, EncodeFile, OpenMode.Binary)
    FilePut(fopen, FileIdentBytes)
    FilePut(fopen, FileNameBytes)
    FilePut(fopen, FileContent)
    FilePut(fopen, bytCRC_1)
    FilePut(fopen, bytCRC_2)
    FileClose(fopen)
    System.Windows.Forms.Cursor.Current = System.Windows.Forms.Cursors.Default
    UpdateStatus(0)

    'Delete original file if source and target file are the same
    If (SourceFile = TargetFile) Then
        If FileExist(SourceFile) Then Kill(SourceFile)
    End If

NoWritingToFile:
    If AbortUltraRun = True Then
        'Return NO file and abort error value
        UltraReturnValue = 11
        EncodeFile = SourceFile
    End If
    UpdateStatus(0)
    System.Windows.Forms.Cursor.Current = System.Windows.Forms.Cursors.Default
    Exit Function

ErrExit:
    FileClose(fopen)
    UltraReturnValue = 12
    FileErrDescription = Err.Description
    EncodeFile = SourceFile
    System.Windows.Forms.Cursor.Current = System.Windows.Forms.Cursors.Default
    UpdateStatus(0)
    Exit Function

ErrExit2:
    FileClose(fopen)
    UltraReturnValue = 12
    FileErrDescription = Err.Description
    EncodeFile = SourceFile
    System.Windows.Forms.Cursor.Current = System.Windows.Forms.Cursors.Default
    UpdateStatus(0)
    Exit Function
End Function

'################################################################################################
'#  DecodeFile:
'#  If file is encrypted as UCC then file is decoded and target file is saved in same dir as the
'#  source file.
'#
'#  SourceFile: Full path of file to decrypt
'#  TargetFile: Destination file (may be the same as SourceFile)
'#         Key: The key to be used for decryption
'#         PCC: The Personal Crypto Code to use for decryption
'################################################################################################
Private Function DecodeFile(ByVal SourceFile As String, ByVal TargetFile As String, ByVal Key As String, ByVal PCC As String) As String
    Dim fopen As Short
    Dim FileSize, I As Integer
    Dim bytCRC1, bytCRC2, bytCalc1, bytCalc2 As Byte 'The fields of the decoded file CRC
    Dim FileContent() As Byte, FileName As String, DummyLen As Short, DataPos As Short
    Dim ProgressRefresh As Short, CurrProgress As Short
    ProgressRefresh = 5000
    AbortUltraRun = False

    On Error GoTo ErrExit
    fopen = FreeFile()
    'Read file into bytearray
    System.Windows.Forms.Cursor.Current = System.Windows.Forms.Cursors.WaitCursor
    FileOpen(fopen, SourceFile, OpenMode.Binary)
    ReDim FileContent(LOF(fopen) - 1)
    FileGet(fopen, FileContent)
    FileClose(fopen)
    System.Windows.Forms.Cursor.Current = System.Windows.Forms.Cursors.Default

    'Set key for decoding
    SetKey(Key, PCC)

    'Get encoded filename
    'DataPos: position in the file, DummyLen: length of the random dummy before the extension
    DataPos = Len(FILE_VERSION)  'Points to begining of encrypted filename
    DummyLen = DecodeByte(FileContent(DataPos))  'The dummy's first byte holds its length
    If DataPos + DummyLen > UBound(FileContent) Then GoTo StructureError
    Dim bytChar As Byte
    For I = 2 To DummyLen  'the dummy may only be 255 chars
        bytChar = DecodeByte(FileContent(DataPos + I - 1))
        If I = DummyLen - 1 Then bytCRC1 = bytChar
        If I = DummyLen Then bytCRC2 = bytChar
    Next
    DataPos = Len(FILE_VERSION) + DummyLen  'Points to begining of actual filename
    Dim sPos As Short
    FileName = ""
    Do
        bytChar = DecodeByte(FileContent(DataPos + sPos))
        If bytChar <> 0 Then  'names cannot contain null chars
            FileName = FileName & Chr(bytChar)
        End If
        sPos = sPos + 1
    Loop While bytChar <> 0  'Filename is null-terminated
    If InStr(FileName, "\") > 0 Or InStr(FileName, "/") > 0 Then GoTo StructureError  'The extension must keep the file in its folder
    If FileName <> "" Then FileName = "." & FileName  'put a period before extension
    DataPos = Len(FILE_VERSION) + DummyLen + sPos  'Points to actual file content

    'Decrypt file
    CurrProgresValue = 0
    FileSize = UBound(FileContent) - DataPos - 2  '2 is for the CRC bytes at EOF
    For I = 0 To FileSize
        'Now start on the rest of the data
        FileContent(I) = DecodeByte(FileContent(I + DataPos))  'Decode a single byte at a time

        If (I Mod ProgressRefresh) = 0 Then
            'Update progress and poll for Abort click
            System.Windows.Forms.Application.DoEvents()
            If AbortUltraRun = True Then Exit For
            'Must match the progress ratio settings at the begnning of this module
            CurrProgress = CInt(I / FileSize * PROGRESS_DECRYPT)
            If CurrProgress <> CurrProgresValue Then
                CurrProgresValue = CurrProgress
                UpdateStatus(CurrProgresValue)
            End If
        End If
    Next

    If AbortUltraRun = True Then GoTo NoWritingToFile


    'Grab checksum values
    bytCalc1 = FileContent(UBound(FileContent) - 1)
    bytCalc2 = FileContent(UBound(FileContent))
    'check whether these values are equal to those stored on the file
    bytCalc1 = DecodeByte(bytCalc1)
    bytCalc2 = DecodeByte(bytCalc2)

    If (bytCRC1 <> bytCalc1) Or (bytCRC2 <> bytCalc2) Then GoTo StructureError

    'If this far, we have an UCC file structure, but the file itself may still be corrupt...

    'Now we can start decompressing the file
    ReDim Preserve FileContent(UBound(FileContent) - DataPos - 2)
    HuffDecodeByte(FileContent, UBound(FileContent) + 1)
    If AbortUltraRun = True Then GoTo ExitSub
    If UltraReturnValue <> 0 Then GoTo ExitSub  'CRC error found during Huffman decoding

    'Prepare target file
    On Error GoTo ErrExit2
    DecodeFile = CutFileExt(TargetFile) & FileName
    'Delete file if already exists
    If FileExist(DecodeFile) Then Kill(DecodeFile)

    'Create the decoded output file
    fopen = FreeFile()
    System.Windows.Forms.Cursor.Current = System.Windows.Forms.Cursors.WaitCursor
    FileOpen(fopen, DecodeFile, OpenMode.Binary)
    FilePut(fopen, FileContent)
    FileClose(fopen)
    System.Windows.Forms.Cursor.Current = System.Windows.Forms.Cursors.Default

    'Delete original file if source and target file are the same
    If (SourceFile = TargetFile) Then
        If FileExist(SourceFile) Then Kill(SourceFile)
    End If

NoWritingToFile:
ExitSub:
    UpdateStatus(0)
    If AbortUltraRun = True Then
        'Return NO file and abort error value
        UltraReturnValue = 21
        DecodeFile = SourceFile
    End If
    System.Windows.Forms.Cursor.Current = System.Windows.Forms.Cursors.Default
    Exit Function

ErrExit:
    FileClose(fopen)
    UpdateStatus(0)
    UltraReturnValue = 22
    FileErrDescription = Err.Description
    System.Windows.Forms.Cursor.Current = System.Windows.Forms.Cursors.Default
    Exit Function

ErrExit2:
    FileClose(fopen)
    UpdateStatus(0)
    UltraReturnValue = 22
    FileErrDescription = Err.Description
    System.Windows.Forms.Cursor.Current = System.Windows.Forms.Cursors.Default
    Exit Function

StructureError:
    UpdateStatus(0)
    UltraReturnValue = 23
    System.Windows.Forms.Cursor.Current = System.Windows.Forms.Cursors.Default
    Exit Function
End Function

'################################################################################################
'#  CheckUltraFile:
'#  Checks the file structure for ULTRA formatting
'################################################################################################
Public Function CheckUltraFile(ByVal Source As String) As Short
    On Error Resume Next
    Dim FileIdentifier() As Byte, FileIdentString As String
    Dim fopen As Short

    'Read first few bytes from file
    fopen = FreeFile()
    FileOpen(fopen, Source, OpenMode.Binary)
    ReDim FileIdentifier(Len(FILE_VERSION) - 1)
    FileGet(fopen, FileIdentifier)
    FileClose(fopen)

    'Convert bytes to string and check against the File Identification String
    FileIdentString = System.Text.Encoding.GetEncoding(1252).GetString(FileIdentifier)

    If FileIdentString = FILE_VERSION Then
        'Now we can take a very calculated guess
        CheckUltraFile = 1
    ElseIf UCase(Right(Source, 4)) = ".UCC" Then
        'But, hey! It was ending with a .UCC... Could possibly be a corrupt file?
        CheckUltraFile = 2
    Else
        'Nah, sorry...
        CheckUltraFile = 0
    End If
End Function

'################################################################################################
'#  EncodeString:
'#  Compresses and encrypts a string and adds version and identification strings.
'################################################################################################
Public Function EncodeString(ByRef TextIn As String, ByRef KeyString As String, _
                   ByRef PCCString As String) As String
    Dim TempStr As String, DummyStr As String, bytCRC_1 As Byte
    Dim bytCRC_2 As Byte
    System.Windows.Forms.Cursor.Current = System.Windows.Forms.Cursors.WaitCursor
    AbortUltraRun = False  'reset abort run flag

    TempStr = HuffEncodeString(TextIn)  'Start off by compressing text or file

    'Create a dummy string to use as checksum
    DummyStr = RandomDummy()
    bytCRC_1 = Asc(Mid(DummyStr, Len(DummyStr) - 1, 1))
    bytCRC_2 = Asc(Mid(DummyStr, Len(DummyStr), 1))

    'Add DummyStr, bytCRC_1 and bytCRC_2
    TempStr = DummyStr & TempStr & Chr(bytCRC_1) & Chr(bytCRC_2)

    'Set the key and PCC
    SetKey(KeyString, PCCString)

    'Encrypt the text
    'The string must first be converted into a bytearray to make sure all characters are converted
    Dim bytesToEncrypt() As Byte
    bytesToEncrypt = System.Text.Encoding.GetEncoding(1252).GetBytes(TempStr)  'We simply convert chars into bytes
    EncodeByteArray(bytesToEncrypt)
    If AbortUltraRun = True Then UltraReturnValue = 11 : GoTo LAborted  'Return NO text and abort error value
    TempStr = System.Text.Encoding.GetEncoding(1252).GetString(bytesToEncrypt)

    'Base64 the encrypted text
    TempStr = EncodeStr64(TempStr, TEXT_MAXPERLINE)

    'Add identification and version strings to text
    TempStr = TEXT_BEGIN & vbCrLf & TEXT_VERSION & vbCrLf & TempStr & vbCrLf & TEXT_END
    EncodeString = TempStr

LAborted:
    System.Windows.Forms.Cursor.Current = System.Windows.Forms.Cursors.Default
    UpdateStatus(0)
End Function

'################################################################################################
'#  DecodeString:
'#  Decompresses and decrypts an UCC string
'################################################################################################
Public Function DecodeString(ByRef TextIn As String, ByRef KeyString As String, _
                  ByRef PCCString As String) As String
    Dim Lng1 As Short, Lng2 As Short, Temp1 As String, Temp2 As String, bytCalc2 As Byte
    Dim bytCalc1 As Byte
    CurrProgresValue = 0
    'Remove begin string, version string and end string
    System.Windows.Forms.Cursor.Current = System.Windows.Forms.Cursors.WaitCursor
    AbortUltraRun = False
    Lng1 = Len(TEXT_BEGIN & vbCrLf & TEXT_VERSION & vbCrLf)
    Lng2 = Len(vbCrLf & TEXT_END)
    Temp1 = Mid(TextIn, Lng1 + 1, Len(TextIn) - Lng1 - Lng2)
    Temp1 = DecodeStr64(Temp1)

    'Set the key and PCC
    SetKey(KeyString, PCCString)

    'Decrypt the text
    Dim bytesToDecrypt() As Byte
    bytesToDecrypt = System.Text.Encoding.GetEncoding(1252).GetBytes(Temp1)  'We simply convert chars into bytes
    DecodeByteArray(bytesToDecrypt)
    If AbortUltraRun = True Then GoTo LErrExit
    Temp1 = System.Text.Encoding.GetEncoding(1252).GetString(bytesToDecrypt)
    System.Windows.Forms.Cursor.Current = System.Windows.Forms.Cursors.Default

    'Verify encoded data before returning original text
    Lng1 = Asc(Left(Temp1, 1))  'The location of the checksum values
    'Check that LenDummy holds the two check bytes and doesn't exceed the maxlength of the text
    If Lng1 < 2 Or Lng1 > Len(Temp1) - 2 Then GoTo LErrExit
    Temp2 = Left(Temp1, Lng1)  'The dummy string storing the checksum values
    bytCalc1 = Asc(Mid(Temp2, Len(Temp2) - 1, 1))
    bytCalc2 = Asc(Mid(Temp2, Len(Temp2), 1))  'Grab original values

    'Check for checksum equality
    If Asc(Mid(Temp1, Len(Temp1) - 1, 1)) = bytCalc1 And Asc(Mid(Temp1, Len(Temp1), 1)) = bytCalc2 Then
        Temp1 = Mid(Temp1, Lng1 + 1, Len(Temp1) - 2 - Lng1)
        Temp1 = HuffDecodeString(Temp1)
        If AbortUltraRun = True Then GoTo LErrExit
    Else
        GoTo LErrExit
    End If
    UpdateStatus(0)
    System.Windows.Forms.Cursor.Current = System.Windows.Forms.Cursors.Default
    GoTo LSkipLabel

LErrExit:
    Temp1 = ""
    UltraReturnValue = 33
    If AbortUltraRun = True Then UltraReturnValue = 21
    UpdateStatus(0)
    System.Windows.Forms.Cursor.Current = System.Windows.Forms.Cursors.Default

LSkipLabel:
    Return Temp1
End Function

'################################################################################################
'#  CheckUltraText:
'#  Checks the text structure for ULTRA formatting
'################################################################################################
Public Function CheckUltraText(ByVal TextIn As String) As Short
    Dim lngLEN As Short, lenVersion As Short, lenEND As Short

    TextIn = TrimText(TextIn)  'Remove whitespaces before and after end/version/begin string if present

    lngLEN = Len(TEXT_BEGIN & vbCrLf)
    lenVersion = Len(TEXT_VERSION & vbCrLf)
    lenEND = Len(vbCrLf & TEXT_END)

    If Left(TextIn, lngLEN) = TEXT_BEGIN & vbCrLf And Right(TextIn, lenEND) <> vbCrLf & TEXT_END Then
        CheckUltraText = 3
        Exit Function
    ElseIf Left(TextIn, lngLEN) <> TEXT_BEGIN & vbCrLf And Right(TextIn, lenEND) = vbCrLf & TEXT_END Then
        CheckUltraText = 3
        Exit Function
    ElseIf Len(TextIn) < lngLEN + lenEND + lenVersion + 1 Then
        'The text was too short to be of structure UCC
        Exit Function
    ElseIf Left(TextIn, lngLEN) <> TEXT_BEGIN & vbCrLf Then
        'Nah, sorry...
        Exit Function
    ElseIf Right(TextIn, lenEND) <> vbCrLf & TEXT_END Then
        'Nah, sorry...
        Exit Function
    ElseIf Mid(TextIn, lngLEN + 1, lenVersion) <> TEXT_VERSION & vbCrLf Then
        'The version number was incorrect...
        CheckUltraText = 2
    Else
        'Now we can take a very calculated guess
        CheckUltraText = 1
    End If
End Function

'##############################################################
'#  Builds an encrypted random length string and returns it
'##############################################################
Private Function RandomDummy() As String
    Dim DummyLen, I, SeedPos, J As Short, bytChar As Byte
    Dim KeyString As String

    Randomize()
    RandomDummy = ""

    'Pick a length between 32 and 255 (this will be the 2 check bytes and the maximum length of the decryption key
    DummyLen = Int(224 * Rnd()) + 32

    'Now we need a "DummyLen" number based on the initial seed key
    If Len(SeedString) > 0 Then
        For I = 1 To Len(SeedString)
            DummyLen = DummyLen Xor Asc(Mid(SeedString, I, 1))
        Next I
    End If
    Do While DummyLen > 255
        DummyLen = DummyLen - 224
    Loop
    If DummyLen < 32 Then DummyLen = DummyLen + 224

    'Start off by adding non-encrypted data
    For I = 1 To DummyLen - 1
        RandomDummy = RandomDummy & Chr(Int(256 * Rnd()))
    Next I

    SeedPos = 1
    'Then the rest is encrypted
    For I = 1 To 16  'The max key length is 16, so quit after that...
        KeyString = ""
        'First make a random key
        For J = 1 To 16
            bytChar = Int(256 * Rnd())
            If Len(SeedString) > 0 Then bytChar = bytChar Xor Asc(Mid(SeedString, SeedPos, 1))
            SeedPos = SeedPos + 1
            If SeedPos > Len(SeedString) Then SeedPos = 1
            KeyString = KeyString & Chr(bytChar)
        Next
        SetKey(KeyString, "")
        'Then encrypt the remaining data in part
        For J = 1 To Len(RandomDummy)
            bytChar = Asc(Mid(RandomDummy, J, 1))
            If I Mod 3 = 0 Then
                bytChar = DecodeByte(bytChar)
            Else
                bytChar = EncodeByte(bytChar)
            End If
            Mid(RandomDummy, J, 1) = Chr(bytChar)
        Next
    Next I

    'Now add lenght check byte last in string
    RandomDummy = Chr(DummyLen) & RandomDummy
End Function

'################################################################################################
'#  RandomFeed:
'#  Allows for seed randomness to "feed" from external sources in an event driven program
'################################################################################################
Public Sub RandomFeed(ByVal X As Single, ByVal Y As Single)
    Static LastY As Single, LastX As Single
    If X = LastX And Y = LastY Then Exit Sub  'Don't process the same xy value twice
    LastX = X
    LastY = Y
    'Convert x and y pos to one byte
    SeedString = SeedString & Chr((CLng(X) Xor CLng(Y)) And 255)
    If Len(SeedString) > 251 Then
        SeedString = Mid(SeedString, 2)
    End If
End Sub

'#################################################################
'#  HuffDecodeString:
'#  Purpose:    Decodes a text that was Huffman compressed
'#  Returns:    A String containing the original, uncompressed
'#              string
'#################################################################
Private Function HuffDecodeString(ByRef Text As String) As String
    Dim TextBytes() As Byte
    TextBytes = System.Text.Encoding.GetEncoding(1252).GetBytes(Text) 'Convert string to byte array
    HuffDecodeByte(TextBytes, Len(Text))
    HuffDecodeString = System.Text.Encoding.GetEncoding(1252).GetString(TextBytes)
End Function

'#################################################################
'#  HuffEncodeString:
'#  Purpose:    Encodes a text using the Huffman compression
'#              scheme
'#  Returns:    A String containing the compressed text
'#################################################################
Private Function HuffEncodeString(ByRef Text As String) As String
    Dim TextBytes() As Byte
    TextBytes = System.Text.Encoding.GetEncoding(1252).GetBytes(Text) 'Convert string to byte array
    HuffEncodeByte(TextBytes, Len(Text))
    HuffEncodeString = System.Text.Encoding.GetEncoding(1252).GetString(TextBytes)
End Function

'#################################################################
'#  HuffEncodeByte:
'#  Purpose:    Encodes a byte array
'#  Parameters: byteArray() contains a pointer to the data
'#              ByteLen is the number of bytes in the array
'#################################################################
Private Structure HUFFMANTREE
    Dim ParentNode As Short
    Dim RightNode As Short
    Dim LeftNode As Short
    Dim Value As Short
    Dim Weight As Integer
End Structure

Private Structure byteArray
    Dim Count As Byte
    Dim Data() As Byte
End Structure

Private Sub HuffEncodeByte(ByRef byteArray() As Byte, ByRef ByteLen As Integer)

    ' **** HE3 STRUCTURE INFO LAYOUT ***
    '   OFFSET     Content
    '   0-3        "HE3" & Chr(13)
    '   4          Checksum of the original data
    '   5-8        Length of original data
    '   9-10       Huffman tree character count 'NumberOfChars'
    '   11-..      Huffman tree
    '          'Char' takes a single ansi byte
    '          'Count' reserves a byte indicating the number of bits needed by a character
    '          The bit sequences of all characters follow, packed into bytes.
    '          0 bit = left node
    '          1 bit = right node
    '<var>   Compressed array

    Dim Node(0 To 511) As HUFFMANTREE, CharValue(0 To 255) As byteArray, bytes As byteArray, BytesNeeded As Integer
    Dim FreqArray(0 To 255) As Integer, chars() As Byte, bitReverse(0 To 7) As Byte
    Dim I As Integer, CharCode As Integer
    Dim J As Integer, LowValue1 As Integer, LowValue2 As Integer
    Dim NodeIndex As Integer, NodesCount As Short, IndexLow1 As Integer, IndexLow2 As Integer
    Dim ByteCount As Integer, bit As Byte, CurByte As Byte, ByteIndex As Integer
    Dim CharCount As Short     'For storing character count
    Const ProgressRefresh As Short = 1000  'the frequency of progress updates
    Dim ProgressVal As Short
    Dim CRC As Byte

    'No data to compress
    If ByteLen = 0 Then
        'Store the data as an uncompressed record
        ReDim Preserve byteArray(ByteLen + 3)
        If ByteLen > 0 Then
            'Byte-by-byte exchange since size of existing content is unknown
            Array.Copy(byteArray, 0, byteArray, 4, ByteLen)
        End If
        byteArray(0) = Asc("H")
        byteArray(1) = Asc("E")
        byteArray(2) = Asc("0")
        byteArray(3) = 13
        Exit Sub
    End If


    '###############################
    '#  Collect character frequency
    '###############################

    ReDim chars(0 To 522)

    'Add the HE3 identification and version
    chars(0) = Asc("H")
    chars(1) = Asc("E")
    chars(2) = Asc("3")
    chars(3) = 13

    ByteIndex = 4

    For I = 0 To ByteLen - 1
        'Keep count of each character occurance
        FreqArray(byteArray(I)) = FreqArray(byteArray(I)) + 1
        If (I Mod ProgressRefresh) = 0 Then
            'Update progress and poll for Abort click
            System.Windows.Forms.Application.DoEvents()
            If AbortUltraRun = True Then Exit Sub
            'Must match the progress ratio settings at the begnning of this module
            ProgressVal = CInt(I / ByteLen * PROGRESS_CALCFREQ)
            If ProgressVal <> CurrProgresValue Then
                CurrProgresValue = ProgressVal
                UpdateStatus(CurrProgresValue)
            End If
        End If
    Next
    '###############################
    '#  END OF CHARACTER FREQUENCY
    '###############################

    '###############################
    '#  PLANT INITIAL HUFFMAN TREE
    '###############################

    '--------------------------------------------------------
    'Plants the initial Huffman tree based on character count
    For I = 0 To 255
        If FreqArray(I) > 0 Then
            NodeIndex = NodesCount
            Node(NodeIndex).Weight = FreqArray(I)
            Node(NodeIndex).Value = I
            Node(NodeIndex).LeftNode = -1 : Node(NodeIndex).RightNode = -1
            Node(NodeIndex).ParentNode = -1
            NodesCount = NodesCount + 1
        End If
    Next

    '---------------------------------------------------------
    'Arrange the Huffman tree in a way that the longest
    'character bit sequences take the least amount of bytes
    '---------------------------------------------------------
    For I = NodesCount To 2 Step -1
        IndexLow1 = -1 : IndexLow2 = -1

        '1. Get the two nodes with the lowest values

        For J = 0 To NodesCount - 1
            ' Add all elements which are nodes
            If Node(J).ParentNode = -1 Then
                If IndexLow1 = -1 Then
                    LowValue1 = Node(J).Weight : IndexLow1 = J ' Assign to first
                ElseIf IndexLow2 = -1 Then
                    LowValue2 = Node(J).Weight : IndexLow2 = J ' Assign to second
                Else
                    If Node(J).Weight < LowValue1 Then
                        If Node(J).Weight < LowValue2 Then
                            If LowValue1 < LowValue2 Then
                                LowValue2 = Node(J).Weight : IndexLow2 = J
                            Else
                                LowValue1 = Node(J).Weight : IndexLow1 = J
                            End If
                        Else
                            LowValue1 = Node(J).Weight : IndexLow1 = J
                        End If
                    Else
                        If Node(J).Weight < LowValue2 Then
                            LowValue2 = Node(J).Weight : IndexLow2 = J
                        End If
                    End If
                End If
            End If
        Next

        '2. Create new parent node and cross link nodes

        NodeIndex = NodesCount

        Node(NodeIndex).Weight = LowValue1 + LowValue2
        Node(NodeIndex).LeftNode = IndexLow1
        Node(NodeIndex).RightNode = IndexLow2
        Node(NodeIndex).ParentNode = -1
        Node(NodeIndex).Value = -1
        Node(IndexLow1).ParentNode = NodesCount
        Node(IndexLow2).ParentNode = NodesCount
        NodesCount = NodesCount + 1
    Next
    '*** END OF ARRANGING HUFFMAN TREE ****

    ' Create bit sequences for all leaf nodes

    'Create sequence for first character, default the bytes array with 0's
    ReDim bytes.Data(255)

    CreateBitSequences(Node, NodesCount - 1, bytes, CharValue)

    '*************************************
    '* CALCULATE NEEDED BYTES FOR NEW FILE
    '* Stores the result in BytesNeeded
    '*************************************
    For I = 0 To 255
        If FreqArray(I) > 0 Then
            BytesNeeded = BytesNeeded + CharValue(I).Count * FreqArray(I)
        End If
    Next

    ' Convert BitSize to byte size
    BytesNeeded = IIf(BytesNeeded Mod 8 = 0, BytesNeeded \ 8, (BytesNeeded \ 8) + 1)
    If BytesNeeded = 0 Or BytesNeeded > ByteLen Then
        'Store the data as an uncompressed record
        ReDim Preserve byteArray(ByteLen + 3)
        Array.Copy(byteArray, 0, byteArray, 4, ByteLen)  'Byte-by-byte exchange since size of existing content is unknown
        byteArray(0) = Asc("H") : byteArray(1) = Asc("E")
        byteArray(2) = Asc("0") : byteArray(3) = 13
        Exit Sub
    End If

    CRC = 0
    For I = 0 To ByteLen - 1
        CRC = CRC Xor byteArray(I)
        If (I Mod 10000) = 0 Then
            'Update progress and poll for Abort click
            System.Windows.Forms.Application.DoEvents()

            If AbortUltraRun = True Then Exit Sub

            'Must match the progress ratio settings at the begnning of this module
            ProgressVal = CInt(I / ByteLen * PROGRESS_CALCCRC + PROGRESS_CALCFREQ)

            If ProgressVal <> CurrProgresValue Then
                CurrProgresValue = ProgressVal
                UpdateStatus(CurrProgresValue)
            End If
        End If
    Next
    chars(ByteIndex) = CRC
    ByteIndex = ByteIndex + 1  ' First element in original character after header
    BitConverter.GetBytes(ByteLen).CopyTo(chars, ByteIndex)
    ByteIndex = ByteIndex + 4  ' First element in bitstring

    bitReverse(0) = 1
    bitReverse(1) = 2
    bitReverse(2) = 4
    bitReverse(3) = 8
    bitReverse(4) = 16
    bitReverse(5) = 32
    bitReverse(6) = 64
    bitReverse(7) = 128

    ' Store huffman tree in actual format:
    '   NumberOfChars       2 bytes
    '   Char                1 byte
    '   BitLen              1 byte
    '   BitSequences       <var>, rounded up to nearest byte
    CharCount = 0
    For I = 0 To 255
        If CharValue(I).Count > 0 Then CharCount = CharCount + 1
    Next I

    BitConverter.GetBytes(CharCount).CopyTo(chars, ByteIndex)
    ByteIndex = ByteIndex + 2
    CharCount = 0
    For I = 0 To 255
        If CharValue(I).Count > 0 Then
            chars(ByteIndex) = I
            ByteIndex = ByteIndex + 1
            chars(ByteIndex) = CharValue(I).Count
            ByteIndex = ByteIndex + 1
            CharCount = CharCount + 16 + CharValue(I).Count
        End If
    Next I
    ReDim Preserve chars(0 To ByteIndex + CharCount \ 8)

    '##########################################################################
    '# STORE HUFFMAN TREE (AN ARRAY OF BITS OF REQUIRED LENGTH PER BYTE)
    '##########################################################################
    bit = 0 : CurByte = 0

    For CharCode = 0 To 255
        If CharValue(CharCode).Count > 0 Then
            For ByteCount = 0 To CharValue(CharCode).Count - 1
                If CharValue(CharCode).Data(ByteCount) Then CurByte = CurByte + bitReverse(bit)
                bit = bit + 1
                If bit = 8 Then
                    chars(ByteIndex) = CurByte
                    ByteIndex = ByteIndex + 1
                    CurByte = 0 : bit = 0
                End If
            Next
        End If
    Next
    ' Save last bits from last byte
    If bit > 0 Then
        chars(ByteIndex) = CurByte
        ByteIndex = ByteIndex + 1
    End If

    '##########################################################################
    '# Store the Huffman encoded data with the huffman tree end
    '##########################################################################

    ReDim Preserve chars(ByteIndex - 1 + BytesNeeded)

    ByteCount = 0 : bit = 0

    For I = 0 To ByteLen - 1
        CharCode = byteArray(I)
        ' Convert Char to bit array
        For J = 0 To CharValue(CharCode).Count - 1
            If CharValue(CharCode).Data(J) = 1 Then ByteCount = ByteCount + bitReverse(bit)
            bit = bit + 1
            If bit = 8 Then
                chars(ByteIndex) = ByteCount
                ByteIndex = ByteIndex + 1
                bit = 0 : ByteCount = 0
            End If
        Next

        If (I Mod 10000) = 0 Then
            'Update progress and poll for Abort click
            System.Windows.Forms.Application.DoEvents()
            If AbortUltraRun = True Then Exit Sub
            'Must match the progress ratio settings at the begnning of this module
            ProgressVal = CInt(I / ByteLen * PROGRESS_ENCHUFF + PROGRESS_CALCFREQ + PROGRESS_CALCCRC)
            If ProgressVal <> CurrProgresValue Then
                CurrProgresValue = ProgressVal
                UpdateStatus(CurrProgresValue)
            End If
        End If
    Next
    ' Save last bits from last byte
    If bit > 0 Then
        chars(ByteIndex) = ByteCount
        ByteIndex = ByteIndex + 1
    End If
    ReDim byteArray(0 To ByteIndex - 1)
    Array.Copy(chars, byteArray, ByteIndex)
    '##########################################################################
    '# FINISHED ENCODING THE STREAM
End Sub

'#################################################################
'#  HuffDecodeByte:
'#  Purpose:    Decodes a byte array
'#  Parameters: byteArray() contains a pointer to the data
'#              ByteLen is the number of bytes in the array
'#################################################################

Private Sub HuffDecodeByte(ByRef byteArray() As Byte, ByRef ByteLen As Integer)
    Dim Index As Integer, NewLen As Integer, CRC As Byte
    Dim NumberOfChars As Short

    Dim bitReverse(0 To 7) As Byte
    Dim I As Integer, J As Integer, CharCode As Integer, CurrentBit As Byte, byteCount As Short
    Dim ReadBuf() As Byte
    Dim CharValue(255) As byteArray
    Const ProgressRefresh As Short = 10000
    Dim ProgressVal As Short

    Dim Node(0 To 511) As HUFFMANTREE, NodesCount As Integer

    '##########################################################################
    '# Check HE3 Identification
    '##########################################################################
    If byteArray(0) <> Asc("H") Or byteArray(1) <> Asc("E") Or byteArray(3) <> 13 Then
        'No HE identification found
        Err.Raise(vbObjectError, "HuffmanDecode()", _
        "The data either was not compressed with HE3 or is corrupt (identification string not found)")
    ElseIf byteArray(2) = Asc("0") Then
        '*************************************************************************
        '***** CASE:  NO COMPRESSION
        '*************************************************************************
        Array.Copy(byteArray, 4, byteArray, 0, ByteLen - 4)
        ReDim Preserve byteArray(0 To ByteLen - 5)
        Exit Sub

    ElseIf byteArray(2) <> Asc("3") Then
        '*************************************************************************
        '***** CASE:  STRUCTURE ERROR
        '*************************************************************************
        Err.Raise(vbObjectError, "HuffmanDecode()", _
        "The data either was not compressed with HE3 or is corrupt (identification string not found)")
        Exit Sub
    End If

    '*************************************************************************
    '***** CASE:  HUFFMAN COMPRESSION
    '*************************************************************************

    '##########################################################################
    '# READ CHECKSUM
    '##########################################################################
    Index = 5  ' Point to first byte which is after HE3 identification
    CRC = byteArray(Index - 1)
    Index = Index + 1

    NewLen = BitConverter.ToInt32(byteArray, Index - 1)  ' Get length of file
    Index = Index + 4

    If NewLen = 0 Then Exit Sub
    ReDim ReadBuf(0 To NewLen - 1)

    '##########################################################################
    '# CREATE HUFFMAN TREE
    '##########################################################################

    '### READ HUFFMAN INDEX
    NumberOfChars = BitConverter.ToInt16(byteArray, Index - 1)  ' Get number of characters in the tree
    Index = Index + 2
    For I = 1 To NumberOfChars
        CharCode = byteArray(Index - 1)
        Index = Index + 1
        CharValue(CharCode).Count = byteArray(Index - 1)
        Index = Index + 1
        ReDim CharValue(CharCode).Data(0 To CharValue(CharCode).Count - 1)
    Next I

    bitReverse(0) = 1
    bitReverse(1) = 2
    bitReverse(2) = 4
    bitReverse(3) = 8
    bitReverse(4) = 16
    bitReverse(5) = 32
    bitReverse(6) = 64
    bitReverse(7) = 128

    CurrentBit = byteArray(Index - 1)
    Index = Index + 1

    byteCount = 0

    For I = 0 To 255
        If CharValue(I).Count > 0 Then
            For J = 0 To CharValue(I).Count - 1
                If (CurrentBit And bitReverse(byteCount)) Then
                    CharValue(I).Data(J) = 1
                End If
                byteCount = byteCount + 1
                If byteCount = 8 Then
                    CurrentBit = byteArray(Index - 1)
                    Index = Index + 1
                    byteCount = 0
                End If
            Next
        End If
    Next
    If byteCount = 0 Then Index = Index - 1  ' Fix undone automatic loop increase

    'PLANT INITIAL HUFFMAN TREE BY ASSIGNING A CHARACTER TO , CHAR.COUNT & BIT ARRAY

    ' Note: We don't create any bitlengths or codes since we've got them already.
    NodesCount = 1
    Node(0).LeftNode = -1 : Node(0).RightNode = -1
    Node(0).ParentNode = -1 : Node(0).Value = -1 'Value = -1: Real Node

    For I = 0 To 255
        ' Create a Huffman tree
        CreateTree(Node, NodesCount, I, CharValue(I))
    Next

    '##########################################################################
    '# READ HUFFMAN TREE & DECODE STREAMS
    '##########################################################################

    '### USE THE HUFFMAN TREE TO DECODE BIT STREAM
    Dim CharCount As Integer, NodeIndex As Integer
    CharCount = 0

    For Index = Index To ByteLen
        CurrentBit = byteArray(Index - 1)
        byteCount = 0
        Do
            If (CurrentBit And bitReverse(byteCount)) Then
                NodeIndex = Node(NodeIndex).RightNode
            Else
                NodeIndex = Node(NodeIndex).LeftNode
            End If

            If Node(NodeIndex).Value > -1 Then  ' Node is a leaf node
                ReadBuf(CharCount) = Node(NodeIndex).Value  ' copy the character to the output array

                CharCount = CharCount + 1 ' increase the character counter

                If CharCount = NewLen Then
                    Exit For ' exit if read count is equal to original length
                End If

                NodeIndex = 0 ' recycle the input index to start at root
            End If
            byteCount = byteCount + 1
        Loop While byteCount < 8

        If (Index Mod ProgressRefresh) = 0 Then
            'Update progress and poll for Abort click
            System.Windows.Forms.Application.DoEvents()
            If AbortUltraRun = True Then Exit Sub
            'Must match the progress ratio settings at the begnning of this module
            ProgressVal = CInt(Index / ByteLen * PROGRESS_DECHUFF + PROGRESS_DECRYPT)
            If ProgressVal <> CurrProgresValue Then
                CurrProgresValue = ProgressVal
                UpdateStatus(CurrProgresValue)
            End If
        End If
    Next

    Dim bytCalcCRC As Byte
    bytCalcCRC = 0

    For I = 0 To CharCount - 1
        bytCalcCRC = bytCalcCRC Xor ReadBuf(I)
        If (I Mod ProgressRefresh) = 0 Then
            'Update progress and poll for Abort click
            System.Windows.Forms.Application.DoEvents()
            If AbortUltraRun = True Then Exit Sub
            'Must match the progress ratio settings at the begnning of this module
            ProgressVal = CInt(I / CharCount * PROGRESS_CHECKCRC + PROGRESS_DECRYPT + PROGRESS_DECHUFF)
            If ProgressVal <> CurrProgresValue Then
                CurrProgresValue = ProgressVal
                UpdateStatus(CurrProgresValue)
            End If
        End If
    Next

    If bytCalcCRC <> CRC Then UltraReturnValue = 5

    ReDim byteArray(0 To CharCount - 1)
    Array.Copy(ReadBuf, byteArray, CharCount)
End Sub

'#################################################################
'#  CreateBitSequences:
'#  Purpose:    Fills the bytes array with bit sequences that
'#              are the shortest sequences possible in
'#              accordance with the Huffman algorythm. The byte
'#              arrays are then stored into the CharValue array.
'#  Parameters: Nodes is an array of nodes containing
'#              all huffmantree information
'#              NodeIndex is the index of the node to process
'#              bytes is the bytearray to be updated recursively
'#              CharValue() is the array holding all unique chars
'#              and their equivalent minimum bytesequence
'#################################################################
Private Sub CreateBitSequences(ByRef Nodes() As HUFFMANTREE, ByVal NodeIndex As Short, ByRef bytes As byteArray, ByRef CharValue() As byteArray)
    'If node contains a character, store it in CharValue array
    'else recursively call CreateBitSequences

    If Nodes(NodeIndex).Value > -1 Then  ' Node is Leaf Node
        CharValue(Nodes(NodeIndex).Value) = bytes
        CharValue(Nodes(NodeIndex).Value).Data = CType(bytes.Data.Clone(), Byte())
    Else  'If Node is Parent Node
        If Nodes(NodeIndex).LeftNode > -1 Then  ' If Not Node then parse until leaf node found
            Dim bytesCopy As byteArray
            bytesCopy = bytes
            bytesCopy.Data(bytesCopy.Count) = 0  ' Store left node as 0 at appropriate bit
            bytesCopy.Count = bytesCopy.Count + 1 ' Increase bit count
            CreateBitSequences(Nodes, Nodes(NodeIndex).LeftNode, bytesCopy, CharValue)
        End If

        If Nodes(NodeIndex).RightNode > -1 Then
            Dim bytesCopy As byteArray
            bytesCopy = bytes
            bytesCopy.Data(bytesCopy.Count) = 1  ' Store right node as 1
            bytesCopy.Count = bytesCopy.Count + 1 ' Increase bit count
            CreateBitSequences(Nodes, Nodes(NodeIndex).RightNode, bytesCopy, CharValue)
        End If
    End If
End Sub

'#################################################################
'#  CreateTree:
'#  Purpose:    Follows the bit sequence of a character down
'#              the huffmantree, adding the nodes that are
'#              missing, and stores the char in the last node.
'#  Parameters: Nodes() is an array of nodes containing
'#              all huffmantree information
'#              NodesCount is the number of nodes in the array
'#              CharCode is the character to look up
'#              bytes is the bytearray including the bitsequency
'#              content & bitlengths for the char.
'#################################################################
Private Sub CreateTree(ByRef Nodes() As HUFFMANTREE, ByRef NodesCount As Integer, ByRef CharCode As Integer, ByRef bytes As byteArray)
    Dim CurrentNode As Integer, I As Short
    CurrentNode = 0
    For I = 0 To bytes.Count - 1
        'First finish a path down the tree that is already in use
        If bytes.Data(I) = 0 Then  ' it is in fact the left node
            If Nodes(CurrentNode).LeftNode = -1 Then
                Nodes(CurrentNode).LeftNode = NodesCount
                Nodes(NodesCount).ParentNode = CurrentNode
                Nodes(NodesCount).LeftNode = -1
                Nodes(NodesCount).RightNode = -1
                Nodes(NodesCount).Value = -1 ' copy the element values to the current
                NodesCount = NodesCount + 1 ' a new node was just created!
            End If
            CurrentNode = Nodes(CurrentNode).LeftNode
        ElseIf bytes.Data(I) = 1 Then ' it is in fact the right node
            If Nodes(CurrentNode).RightNode = -1 Then
                Nodes(CurrentNode).RightNode = NodesCount
                Nodes(NodesCount).ParentNode = CurrentNode
                Nodes(NodesCount).LeftNode = -1
                Nodes(NodesCount).RightNode = -1
                Nodes(NodesCount).Value = -1 ' copy the element values to the current
                NodesCount = NodesCount + 1 ' a new node was just created!
            End If
            CurrentNode = Nodes(CurrentNode).RightNode
        Else
            Stop
        End If
    Next
    Nodes(CurrentNode).Value = CharCode
End Sub

'#################################################################
'# End of Huffman code & declarations
'#################################################################

'#################################################################
'#  PadString:
'#  Pads a string to an even 8 bytes for textencryption.
'#################################################################
Private Function PadString(ByRef strData As String) As String
    Dim lngLenData As Integer, lngLenPad As Short, strPad As String
    lngLenData = Len(strData) 'Length of data string
    lngLenPad = ((lngLenData \ 8) + 1) * 8 - lngLenData   'Length of padding string
    strPad = New String(Chr(lngLenPad), lngLenPad) 'String containing padding bytes
    Return strData & strPad  'Add padding to data string and return padded string
End Function

'#################################################################
'#  UnPadString:
'#  Unpads a string that was earlier padded by PadString.
'#################################################################
Private Function UnpadString(ByRef strData As String) As String
    Dim lngLenData As Integer, lngLenPad As Integer

    lngLenData = Len(strData) 'Length of paddeded data string
    If lngLenData = 0 Then Exit Function  'There is no data to unpad
    lngLenPad = Asc(Right(strData, 1))  'Last char contains number of padbytes used
    If lngLenPad > 8 Then lngLenPad = 0


    Return Left(strData, lngLenData - lngLenPad) 'Returnstring minus padding bytes
End Function

'#################################################################
'#  EncodeStr64:
'#  Translates an encoded string to Base64 code with breaklines
'#################################################################
Private Function EncodeStr64(ByRef encString As String, ByVal MaxPerLine As Short) As String
    Dim lngLenChar As Integer  'Number of characters in encoding string
    Dim GrpCount As Integer, lngGroup As Integer  'Amount of byte groups in the encstring and iterator value
    Dim bytQuantum(3) As Byte, bytCalc() As Byte  'A byte group and temporary storage for Base64 translated bytes
    Dim strSnippet As String, LineCounter As Short  'Temporary storage for last chars in Base64 and line break counter
    Dim lngTMP As Integer
    Dim intByte As Short, targetpos As Integer

    lngLenChar = Len(encString)    'Get char length of encstring
    GrpCount = lngLenChar \ 3  'Calculate the number of byte groups in the string to encode
    targetpos = 0  'Initialize bytecounter
    If MaxPerLine < 10 Then MaxPerLine = 10  'There must at least be a minimum of 10chars per line
    lngGroup = GrpCount + 1

    MakeEncTab()  'Make an encrypt-decrypt table

    'Encode the string one byte group at a time
    If GrpCount > 0 Then
        'Reserve bytes for entire length of the compressed array
        ReDim bytCalc((GrpCount * 4) - 1)
        'Split encstring into 3 bytegroups
        For lngTMP = 0 To GrpCount - 1
            'Determine next set of three bytes to encode
            For intByte = 0 To 2
                'Enter 3 chars as bytes into quantum
                bytQuantum(intByte) = Asc(Mid(encString, (lngTMP * 3) + intByte + 1, 1))
            Next intByte
            'Transform quantum to base64 code
            EncodeQuantumB(bytQuantum)

            'Add encoded bytes to bytCalc()
            bytCalc(targetpos) = bytQuantum(0)
            bytCalc(targetpos + 1) = bytQuantum(1)
            bytCalc(targetpos + 2) = bytQuantum(2)
            bytCalc(targetpos + 3) = bytQuantum(3)

            'Update counters
            LineCounter = LineCounter + 4  'Counts the number of bytes on line
            If LineCounter >= MaxPerLine Then  'Prevent too long lines
                'New length of bytCalc
                ReDim Preserve bytCalc(UBound(bytCalc) + 2)
                LineCounter = 0   'Start of new line
                'Add linebreaks
                bytCalc(targetpos + 4) = 13
                bytCalc(targetpos + 5) = 10
                targetpos = targetpos + 6
            Else
                targetpos = targetpos + 4
            End If
        Next lngTMP
        'Get string from bytCalc()
        EncodeStr64 = System.Text.Encoding.GetEncoding(1252).GetString(bytCalc)
    End If

    'Now, deal with remaining (1 or 2 chars)
    Select Case lngLenChar Mod 3
        Case 0
            'Array consumed fully
            strSnippet = ""
        Case 1
            '1 char remaining
            'Add remaining char to quantum
            bytQuantum(0) = Asc(Mid(encString, lngLenChar, 1))
            'Fill Quantum with 0
            bytQuantum(1) = 0
            bytQuantum(2) = 0
            'Encode quantum
            EncodeQuantumB(bytQuantum)
            'Get string from the last Base64 quantum
            strSnippet = System.Text.Encoding.GetEncoding(1252).GetString(bytQuantum)
            'Replace the filler bytes with padding chars
            strSnippet = Left(strSnippet, 2) & "=="
        Case 2
            '2 chars remaining
            'Add remaining chars to quantum
            bytQuantum(0) = Asc(Mid(encString, lngLenChar - 1, 1))
            bytQuantum(1) = Asc(Mid(encString, lngLenChar, 1))
            'Fill Quantum with 0
            bytQuantum(2) = 0
            'Encode quantum
            EncodeQuantumB(bytQuantum)
            'Get string from the last Base64 quantum
            strSnippet = System.Text.Encoding.GetEncoding(1252).GetString(bytQuantum)
            'Replace the filler byte with a padding char
            strSnippet = Left(strSnippet, 3) & "="
    End Select

    'Encode and add last byte snippets to return array
    EncodeStr64 = EncodeStr64 & strSnippet
End Function

'#################################################################
'#  DecodeStr64:
'#  Translates an encoded string from Base64 into an 8bit ascii
'#  string.
'#################################################################
Private Function DecodeStr64(ByRef decString As String) As String
    Dim bytDestin() As Byte, lngLenChar As Integer
    Dim bytDecoded(3) As Byte, bytQuote As Short, bytTMP As Short, intCounter As Integer
    Dim CharPos As Integer
    lngLenChar = Len(decString)
    If lngLenChar < 4 Then Exit Function  'Less then 4 chars is not enough to decode
    'Reserve maximum amount of bytes needed to decode string
    ReDim bytDestin(((lngLenChar \ 4) * 3) - 1)
    intCounter = 0
    bytTMP = 0
    MakeDecTab()

    For CharPos = 1 To Len(decString)
        bytQuote = CByte(Asc(Mid(decString, CharPos, 1)))
        bytQuote = aDecTab(bytQuote)
        'If Quote is Base64 then decode, else ignore
        If bytQuote >= 0 Then
            bytDecoded(bytTMP) = bytQuote
            bytTMP = bytTMP + 1
            'Check if bytes can be decoded into a quantum
            If bytTMP = 4 Then
                'Fully encoded quantum, so create 3 unencrypted chars
                bytDestin(intCounter) = (SHL2(bytDecoded(0)) Or SHR4(bytDecoded(1)) And 3)
                intCounter = intCounter + 1
                bytDestin(intCounter) = (SHL4(CByte(bytDecoded(1) And 15)) Or SHR2(bytDecoded(2)) And 15)
                intCounter = intCounter + 1
                bytDestin(intCounter) = SHL6(CByte(bytDecoded(2) And 3)) Or (bytDecoded(3))
                'If there is padding (=) at the end then ignore these bytes
                intCounter = intCounter + 1
                If bytDecoded(3) = 64 Then
                    intCounter = intCounter - 1
                    bytDestin(intCounter) = 0
                End If
                If bytDecoded(2) = 64 Then
                    intCounter = intCounter - 1
                    bytDestin(intCounter) = 0
                End If
                bytTMP = 0
            End If
        End If
    Next CharPos

    'Make sure the length of the destination strings matches the length of the source string
    DecodeStr64 = System.Text.Encoding.GetEncoding(1252).GetString(bytDestin)
    DecodeStr64 = Left(DecodeStr64, intCounter)
End Function

'#################################################################
'#  EncodeQuantumB:
'#  Translates one quantum of 3 bytes into one quantum of
'#  Base64 (4 bytes).
'#################################################################
Private Sub EncodeQuantumB(ByRef b() As Byte)
    Dim B1, B2, B3, B4 As Byte
    B1 = SHR2(b(0)) And 63  ' Drops 2 bits
    B2 = (SHL4(CByte(b(0) And 3)) Or SHR4(b(1)) And 15)  'Combines two bytes
    B3 = (SHL2(CByte(b(1) And 15)) Or SHR6(b(2)) And 3)  'Combines two bytes
    B4 = b(2) And 63  ' Drops 2 bits
    'Assign base64 values to quantum
    b(0) = aEncTab(B1)
    b(1) = aEncTab(B2)
    b(2) = aEncTab(B3)
    b(3) = aEncTab(B4)
End Sub

'#################################################################
'#  MakeDecTab:
'#  Creates a Base64 value table
'#################################################################
Private Sub MakeDecTab()
    Dim lngTMP As Short, intCounter As Short
    'Note: all unused chars are set to -1 in aDecTab()
    'Make -1 all the time. This will hide unused characters
    For lngTMP = 0 To 255
        aDecTab(lngTMP) = -1
    Next lngTMP
    intCounter = 0  'Reset value counter
    'Create 64 values, starting at 0 for "A" to 63 for "/"

    'Fill aDecTab with base64 values
    '0 - 25 (A - Z)
    For lngTMP = Asc("A") To Asc("Z")
        aDecTab(lngTMP) = intCounter
        intCounter = intCounter + 1
    Next lngTMP

    '26 - 51 (a - z)
    For lngTMP = Asc("a") To Asc("z")
        aDecTab(lngTMP) = intCounter
        intCounter = intCounter + 1
    Next lngTMP

    '52 - 61 (0 - 9)
    For lngTMP = Asc("0") To Asc("9")
        aDecTab(lngTMP) = intCounter
        intCounter = intCounter + 1
    Next lngTMP

    '"+" 62
    lngTMP = Asc("+")
    aDecTab(lngTMP) = intCounter
    intCounter = intCounter + 1

    '"/" 63
    lngTMP = Asc("/")
    aDecTab(lngTMP) = intCounter
    intCounter = intCounter + 1

    '"=" used as padding gets the value 64
    lngTMP = Asc("=")
    aDecTab(lngTMP) = intCounter
End Sub

'#################################################################
'#  MakeEncTab:
'#  Creates a Base64 value table
'#################################################################
Private Sub MakeEncTab()
    Dim lngTMP As Short, intCounter As Short
    intCounter = 0
    'Fill aEncTab(0-63) with chars 65-90, 97-122, 48-57, 43 & 47

    'Ascii 65 - 90 (A - Z) stored at 0 - 25
    For lngTMP = Asc("A") To Asc("Z")
        aEncTab(intCounter) = lngTMP
        intCounter = intCounter + 1
    Next lngTMP

    '26 - 51 (a - z)
    For lngTMP = Asc("a") To Asc("z")
        aEncTab(intCounter) = lngTMP
        intCounter = intCounter + 1
    Next lngTMP

    '52 - 61 (0 - 9)
    For lngTMP = Asc("0") To Asc("9")
        aEncTab(intCounter) = lngTMP
        intCounter = intCounter + 1
    Next lngTMP

    '"+" 62
    aEncTab(intCounter) = Asc("+")
    intCounter = intCounter + 1

    '"/" 63
    aEncTab(intCounter) = Asc("/")
    intCounter = intCounter + 1

    '"=" used as padding, so it is not in the table
End Sub

'#################################################################
'#  SHL2, 4, 6:
'#  Performs a bitwise shift left of 2, 4 or 6 bits 
'#################################################################
Private Function SHL2(ByVal bytValue As Byte) As Byte
    Return (bytValue * 4) And 255
End Function

Private Function SHL4(ByVal bytValue As Byte) As Byte
    Return (bytValue * 16) And 255
End Function

Private Function SHL6(ByVal bytValue As Byte) As Byte
    Return (bytValue * 64) And 255
End Function

'#################################################################
'#  SHR2, 4, 6:
'#  Performs a bitwise shift right of 2, 4 or 6 bits 
'#################################################################
Private Function SHR2(ByVal bytValue As Byte) As Byte
    Return (bytValue \ 4)
End Function

Private Function SHR4(ByVal bytValue As Byte) As Byte
    Return (bytValue \ 16)
End Function

Private Function SHR6(ByVal bytValue As Byte) As Byte
    Return (bytValue \ 64)
End Function

'#####################################################################
'# SetReturnString:
'# Sets the return string, based upon the current return value
'#####################################################################
Private Sub SetReturnString()
    Select Case UltraReturnValue
        Case 0
            'No errors
            UltraReturnString = ""
        Case 1
            'No text
            UltraReturnString = "Cannot continue without text (Error 1)"
        Case 2
            'No key
            UltraReturnString = "Cannot continue without key (Error 2)"
        Case 3
            'Key too small
            UltraReturnString = "Key too small/is repeating (Error 3)"
        Case 4
            'File not found
            UltraReturnString = "Source file not found (Error 4)"
        Case 5
            'CRC check failure
            UltraReturnString = "Compression checksum error (Error 5)"
        Case 6
            'File length 0
            UltraReturnString = "Cannot process empty file (Error 6)"
        Case 10
            'Unknown crypto version/corrupt
            UltraReturnString = "Crypto version unknown/contains errors (Error 10)"
        Case 11
            UltraReturnString = "Encoding has been aborted by user"
        Case 12
            UltraReturnString = "File error: " & FileErrDescription & " (Error 12)"
        Case 20
            'Unknown crypto file version/corrupt
            UltraReturnString = "Crypto file version unknown/contains errors (Error 20)"
        Case 21
            UltraReturnString = "Decoding has been aborted by user"
        Case 22
            UltraReturnString = "File error: " & FileErrDescription & " (Error 22)"
        Case 23
            UltraReturnString = "Failed decoding the file (Error 23)"
        Case 30
            'Crypto TEXT_BEGIN/TEXT_END/TEXT_VERSION strings incomplete/corrupt
            UltraReturnString = "Crypto header or footer format incomplete/contains errors (Error 30)"
        Case 33
            UltraReturnString = "Failed decoding the text (Error 33)"
    End Select
End Sub

'#################################################################
'#  KeyQuality:
'#  Returns the key quality in percent. If Key is unsuitable,
'#  0 is returned.
'#        Key: Key to check in percent
'#################################################################
Public Function KeyQuality(ByVal aKey As String) As Short
    Dim I, FullLen, AllChars As Short
    Dim BigLetters, SmallLetters As Boolean

    FullLen = Len(aKey)
    AllChars = FullLen * 3

    'Check whether the key is valid
    If IsValidKey(aKey) = False Then
        KeyQuality = 0
        Exit Function
    End If

    'Check for Big/Small letters
    For I = 1 To Len(aKey)
        If Asc(Mid(aKey, I, 1)) > 64 And Asc(Mid(aKey, I, 1)) < 91 Then  'Big letters detected
            BigLetters = True
        End If

        If Asc(Mid(aKey, I, 1)) > 96 And Asc(Mid(aKey, I, 1)) < 123 Then  'Small letters detected
            SmallLetters = True
        End If
    Next

    If BigLetters = True And SmallLetters = True Then
        AllChars = CInt(AllChars * 1.2)
    End If

    'Check for mixed alfanumeric
    For I = 1 To Len(aKey)
        If Asc(Mid(aKey, I, 1)) > 47 And Asc(Mid(aKey, I, 1)) < 58 Then  'Numbers detected
            If BigLetters = True Or SmallLetters = True Then  'Mixed alfanumeric detected
                AllChars = CInt(AllChars * 1.4)
            End If
            Exit For
        End If
    Next

    'Check for sp-chars
    For I = 1 To Len(aKey)
        If Asc(Mid(aKey, I, 1)) < 48 Or Asc(Mid(aKey, I, 1)) > 122 Or (Asc(Mid(aKey, I, 1)) > 57 And Asc(Mid(aKey, I, 1)) < 65) Then  'Special chars detected
            AllChars = CInt(AllChars * 1.5)
            Exit For
        End If
    Next

    If AllChars > 100 Then AllChars = 100
    KeyQuality = Int(AllChars)
End Function

'#################################################################
'#  FileExist:
'#  Checks if the file specified by FileName exists
'#################################################################
Public Function FileExist(ByRef FileName As String) As Boolean
    'Attempt assign file length to numeric. If file does not exist
    'An error will occur and the file must be non-existent...
    On Error GoTo ErrExit
    Dim FileLength As Long
    FileLength = FileLen(FileName)
    Return True
ErrExit:
    Return False
End Function

'#################################################################
'#  GetFileExt:
'#  Gets the file extension from a file
'#     strFile: File itself or entire file path and name
'#################################################################
Public Function GetFileExt(ByRef strFile As String) As String
    Dim lngTMP, lngExt As Short    'lngTMP is used to travel the string
                                   'lngExt stores the position of the period 
    For lngTMP = 1 To Len(strFile)
        If Mid(strFile, lngTMP, 1) = "." Then lngExt = lngTMP
        If Mid(strFile, lngTMP, 1) = "\" Or Mid(strFile, lngTMP, 1) = "/" Then lngExt = 0  'A period before the file name is no extension
    Next lngTMP
    If lngExt = Len(strFile) Then lngExt = 0 'No extension was present
    'Does not necessarily mean that there is no extension, just that
    'the file name ended with a period
    If lngExt = 0 Then
        Return ""
    End If
    Return LCase(Mid(strFile, lngExt + 1))
End Function

'#################################################################
'#  GetFilePath:
'#  Gets the path of a file
'#       strFile: File itself or entire file path and name
'#################################################################
Public Function GetFilePath(ByRef strFile As String) As String
    Dim lngTMP, lngExt As Short  'lngTMP is used to travel the string
                                 'lngExt stores the position of the last backslash

    For lngTMP = 1 To Len(strFile)
        If Mid(strFile, lngTMP, 1) = "\" Then lngExt = lngTMP
    Next lngTMP

    'No path present?
    If lngExt < 2 Then
        Return ""
    End If

    'Return the path to the file
    Return Left(strFile, lngExt)
End Function

'#################################################################
'#  CutFileExt:
'#  Cuts the file extension from a file
'#     strFile: File itself or entire file path and name
'#################################################################
Public Function CutFileExt(ByRef strFile As String) As String
    Dim lngTMP, lngExt As Short 'lngTMP is used to travel the string
    'lngExt stores the position of the period

    For lngTMP = 1 To Len(strFile)
        If Mid(strFile, lngTMP, 1) = "." Then lngExt = lngTMP
        If Mid(strFile, lngTMP, 1) = "\" Or Mid(strFile, lngTMP, 1) = "/" Then lngExt = 0  'A period before the file name is no extension
    Next lngTMP

    'No extension present?
    If lngExt = 0 Then
        Return strFile
    End If

    'Return the cut part of strFile
    Return Left(strFile, lngExt - 1)
End Function

'#################################################################
'#  CutFilePath:
'#  Cuts the path from a filename
'#      strFile: File itself or entire file path and name
'#################################################################
Public Function CutFilePath(ByRef strFile As String) As String
    Dim lngTMP, lngExt As Short 'lngTMP is used to travel the string
    'lngExt stores the position of the last backslash

    For lngTMP = 1 To Len(strFile)
        If Mid(strFile, lngTMP, 1) = "\" Then lngExt = lngTMP
    Next lngTMP

    'No path present?
    If lngExt = 0 Then
        Return strFile
    End If

    'Return the cut part of strFile
    Return Mid(strFile, lngExt + 1)
End Function

'#################################################################
'#  IsValidKey:
'#  Checks a key or PCC to see if it meets the following
'#  criterias of length and strength:
'#      * The length of the key must be at least 5 chars
'#      * The key must not consist of a repeated part
'#  A valid key returns True.
'#      Key: Key to check for length and repetition
'#################################################################
Public Function IsValidKey(ByVal aKey As String) As Boolean
    Dim InvalidLen As Boolean, UpperRepeats, I As Short

    'Check for length
    If Len(aKey) < 5 Then
        'Length failed
        Exit Function
    End If

    'Check for repeats
    For I = 1 To Int(Len(aKey) / 2)
        InvalidLen = False
        For UpperRepeats = I + 1 To Len(aKey) Step I
            If Mid(aKey, 1, I) <> Mid(aKey, UpperRepeats, I) Then
                InvalidLen = True
                Exit For
            End If
        Next
        'If No Repeats beyond length / 2 then true...
        If InvalidLen = False Then
            Exit For
        End If
    Next

    'Return the result
    Return InvalidLen
End Function

'#################################################################
'#  TrimText:
'#  Cuts off leading and trailing spaces and returns the
'#  trimmed string
'#        aText: Text to trim
'#################################################################
Public Function TrimText(ByVal aText As String) As String
    Dim CurrChar As String, IsSpacer As Boolean

    'Remove leading spaces
    Do
        CurrChar = Left(aText, 1)
        IsSpacer = CurrChar = " " Or CurrChar = vbTab Or CurrChar = vbCr Or CurrChar = vbLf
        If IsSpacer = False Then
            Exit Do
        End If
        aText = Mid(aText, 2)
    Loop

    'Remove trailing spaces
    Do
        CurrChar = Right(aText, 1)
        IsSpacer = CurrChar = " " Or CurrChar = vbTab Or CurrChar = vbCr Or CurrChar = vbLf
        If IsSpacer = False Then
            Exit Do
        End If
        aText = Left(aText, Len(aText) - 1)
    Loop

    TrimText = aText
End Function

End Module
