Imports System.IO
Imports System.Text

Namespace App.Resources
    ''' <summary>
    ''' Checks a product license by reading a record through the native library's login and read
    ''' calls, reading a locker file from disk, and cross-checking the two. InitializeProduct must
    ''' run first. It fixes the product identity and the locker path, and it allocates the module
    ''' and name lists that RegisterKey, VerifyLicense and HasRecord index. VerifyLicense fills
    ''' MYPWD_DONGLE from the native read, then parses the locker through ReadElectronicLocker. That
    ''' method uses the file's leading Int16 to choose ReadLockerHeader or ReadLockerBody. On a
    ''' match, VerifyLicense publishes the allowed modules, product code, issue date and mode into
    ''' shared fields. HasRecord and the getters answer from that shared state, which keeps its
    ''' defaults until a verification succeeds.
    ''' </summary>
    Friend Class LicenseManager

        ''' <summary>
        ''' ReadHaspLocker calls these in the order SetHaspType, HaspLogin, HaspRead, HaspLogout,
        ''' and treats a return of 0 as success.
        ''' </summary>
        Private Declare Function HaspLogin Lib "Genuine.dll" (ByVal vID As Short) As Short
        Private Declare Function HaspLogout Lib "Genuine.dll" () As Short
        Private Declare Function HaspRead Lib "Genuine.dll" (ByRef vData As Byte) As Short
        Private Declare Sub SetHaspType Lib "Genuine.dll" (ByVal HaspNo As Short)

        ''' <summary>
        ''' A locker whose leading Int16 equals this value goes to ReadLockerBody. ReadLockerHeader
        ''' also stamps this value into the FormatCode it returns, so every accepted locker carries
        ''' it.
        ''' </summary>
        Private Const LOCKERTYPE_FILE As Short = 110
        ''' <summary>
        ''' A parsed locker's StatusCode must equal this value for either reader to accept it.
        ''' </summary>
        Private Const LOCKER_STATUS_VALID As Short = 300

        ''' <summary>
        ''' Holds the fields parsed from a format-100 locker. It has no Revision, so
        ''' ReadLockerHeader copies it into a LicenseData with Revision set to 0.
        ''' </summary>
        Friend Structure LicenseHeader
            Friend FormatCode As Short
            Friend StatusCode As Short
            Friend LicenseeName As String
            Friend ProductCode As String
            Friend Flags As Integer
            Friend Version As Short
            Friend ModuleIds() As Integer
            Friend IssueDate As Date
            Friend Tier As Short
        End Structure

        ''' <summary>
        ''' The decoded record for both locker formats and for the native read, though the native
        ''' read fills only StatusCode, LicenseeName, ProductCode and Flags.
        ''' </summary>
        Friend Structure LicenseData
            Friend FormatCode As Short
            Friend StatusCode As Short
            Friend LicenseeName As String
            Friend ProductCode As String
            Friend Flags As Integer
            Friend Version As Short
            Friend ModuleIds() As Integer
            Friend IssueDate As Date
            Friend Tier As Short
            Friend Revision As Integer
        End Structure

        ''' <summary>
        ''' Wraps one byte array, so ModuleBlocks can hold a variable number of arrays of different
        ''' lengths.
        ''' </summary>
        Friend Structure ByteBlock
            Friend Data() As Byte
        End Structure

        ''' <summary>
        ''' Raw text slices of a format-100 locker, listed in the order they are cut from the
        ''' descrambled bytes. Each array is sized from a length prefix n as n+1 bytes.
        ''' </summary>
        Friend Structure HeaderBlocks
            Friend KeyBlock() As Byte
            Friend NameBlock() As Byte
            Friend ProductBlock() As Byte
            Friend DateBlock() As Byte
            Friend FlagBlock() As Byte
            Friend ModuleBlocks() As ByteBlock
            Friend SignatureBlock() As Byte
            Friend PayloadBlock() As Byte
        End Structure

        ''' <summary>
        ''' Same layout as HeaderBlocks, plus TrailerBlock, which is cut last and parsed into
        ''' Revision.
        ''' </summary>
        Friend Structure BodyBlocks
            Friend KeyBlock() As Byte
            Friend NameBlock() As Byte
            Friend ProductBlock() As Byte
            Friend DateBlock() As Byte
            Friend FlagBlock() As Byte
            Friend ModuleBlocks() As ByteBlock
            Friend SignatureBlock() As Byte
            Friend PayloadBlock() As Byte
            Friend TrailerBlock() As Byte
        End Structure

        ''' <summary>
        ''' Set by InitializeProduct. ProductName is the caption of every message box and the
        ''' section name for the stored setting. ProductId and VersionCode are what VerifyLicense
        ''' compares against the locker.
        ''' </summary>
        Friend Structure ProductInfo
            Friend ProductId As Long
            Friend ProductName As String
            Friend VersionCode As Integer
            Friend Edition As Integer
            Friend IsTrial As Boolean
            Friend Label As String
        End Structure

        ''' <summary>
        ''' One RegisterKey entry, pairing a module id with the name HasRecord shows when access is
        ''' refused.
        ''' </summary>
        Friend Structure KeyRecord
            Friend Key As Long
            Friend Value As String
        End Structure

        ''' <summary>
        ''' The last locker record accepted by ReadElectronicLocker; a failed read leaves it
        ''' unchanged.
        ''' </summary>
        Private Shared MYPWD_ELOCKER As LicenseData
        ''' <summary>
        ''' Fields are written only when HaspRead returns 0.
        ''' </summary>
        Private Shared MYPWD_DONGLE As LicenseData
        ''' <summary>
        ''' Folder plus file name resolved by InitializeProduct; VerifyLicense may extend it before
        ''' the file is read.
        ''' </summary>
        Private Shared mLockerFile As String
        ''' <summary>
        ''' Element 0 is a placeholder created by InitializeProduct, so every search starts at 1.
        ''' </summary>
        Private Shared mAryMPList() As KeyRecord
        ''' <summary>
        ''' Upper bound of mAryAllowMPID; a value of 0 means no module is allowed.
        ''' </summary>
        Private Shared mSubMpNo As Integer
        ''' <summary>
        ''' Module ids granted by the verified locker, stored at indexes 1 to mSubMpNo.
        ''' </summary>
        Private Shared mAryAllowMPID() As Long
        Private Shared SysData As ProductInfo
        Private Shared mProductCode As String
        Private Shared mIssueDate As Date
        ''' <summary>
        ''' Copied from the verified locker's Revision; tested by IsLicenseTypeTwo and
        ''' IsLicenseTypeFour.
        ''' </summary>
        Private Shared mMode As Integer

        ''' <summary>
        ''' Opens the file only to read its leading Int16, then closes it and lets the matching
        ''' reader reopen and parse the whole file. A value of 100 goes to ReadLockerHeader and
        ''' LOCKERTYPE_FILE goes to ReadLockerBody. Any other value, a read error, an empty name or
        ''' a missing file returns False.
        ''' </summary>
        Private Shared Function ReadElectronicLocker(ByVal FileName As String) As Boolean
            Dim LockerType As Short
            Dim MYPWD_DEC As LicenseData
            Dim bErr As Boolean
            Dim bResult As Boolean = False

            MYPWD_DEC = Nothing
            bResult = False

            If FileName <> "" Then
                If My.Computer.FileSystem.FileExists(FileName) Then

                    bErr = False
                    Dim FS1 As New System.IO.FileStream(FileName, FileMode.Open, FileAccess.Read)
                    Dim BR1 As New System.IO.BinaryReader(FS1)
                    Try
                        ' A file shorter than two bytes throws here and is treated as unreadable.
                        LockerType = BR1.ReadInt16
                    Catch ex As Exception
                        bErr = True
                    Finally
                        BR1.Close()
                        FS1.Close()
                    End Try
                    If bErr = False Then
                        Select Case LockerType
                            Case 100
                                If ReadLockerHeader(FileName, MYPWD_DEC) Then
                                    bResult = True
                                End If

                            Case LOCKERTYPE_FILE
                                If ReadLockerBody(FileName, MYPWD_DEC) Then
                                    bResult = True
                                End If

                            Case Else
                                bResult = False

                        End Select
                    End If
                End If
            End If

            ' The shared record is replaced only on success, so a failed read keeps the previous
            ' MYPWD_ELOCKER.
            If bResult Then
                MYPWD_ELOCKER = MYPWD_DEC
            End If

            Return bResult

        End Function

        ''' <summary>
        ''' Sets type 11 (iType + 10), logs in, reads into a 112-byte buffer and logs out, filling
        ''' MYPWD_DONGLE from fixed offsets. Returns True only when both login and read return 0. A
        ''' non-zero login or read code is passed back through iErrCode. An exception leaves
        ''' iErrCode untouched and shows its message unless bNotShowMsg is set.
        ''' </summary>
        Private Shared Function ReadHaspLocker(Optional ByVal bNotShowMsg As Boolean = False, Optional ByRef iErrCode As Short = 0) As Boolean
            Dim buf1() As Byte
            Dim Rc As Short
            Dim iType As Short
            Dim RcRead As Short
            Dim bResult As Boolean = False

            Try
                iType = 1
                SetHaspType(CShort(iType + 10))
                Rc = HaspLogin(-32767)

                Select Case Rc
                    Case 0
                        ' The buffer is allocated only after a successful login; on failure, Exit
                        ' Try skips both the read and the logout.
                        ReDim buf1(111)

                    Case Else
                        iErrCode = Rc
                        Exit Try

                End Select

                ' Passing buf1(0) ByRef gives the native side the start of the array, so the array
                ' must hold at least as many bytes as the library writes.
                RcRead = HaspRead(buf1(0))

                Select Case RcRead
                    Case 0
                        ' Offsets used: bytes 0-1 are status as Int16, 2-9 the licensee name (8
                        ' bytes), 10-59 the product code (50 bytes), and 60-63 the flags as Int32.
                        ' Text is decoded with the system default encoding and trimmed of padding
                        ' spaces.
                        MYPWD_DONGLE.StatusCode = BitConverter.ToInt16(buf1, 0)
                        MYPWD_DONGLE.LicenseeName = Trim(System.Text.Encoding.Default.GetString(buf1, 2, 8))
                        MYPWD_DONGLE.ProductCode = Trim(System.Text.Encoding.Default.GetString(buf1, 10, 50))
                        MYPWD_DONGLE.Flags = BitConverter.ToInt32(buf1, 60)
                        bResult = True

                    Case Else
                        iErrCode = RcRead

                End Select

                ' Runs after both a good and a failed read, but not after a failed login or an
                ' exception.
                HaspLogout()

            Catch ex As Exception
                If Not bNotShowMsg Then
                    MessageBox.Show(ex.Message.ToString(), SysData.ProductName, MessageBoxButtons.OK, MessageBoxIcon.Stop)
                End If
                bResult = False
            End Try

            Return bResult

        End Function

        ''' <summary>
        ''' Parses a format-100 locker. The file holds an Int16 format code, then Int16 length
        ''' prefixes for the key, name, product, date and flag slices. Next come an Int16 module
        ''' count n and n module length prefixes, then prefixes for the signature and payload
        ''' slices, then scrambled text. The text is descrambled, cut into slices in that same
        ''' order, and each slice is parsed. MYPWD_DEC is filled only when the parsed status equals
        ''' LOCKER_STATUS_VALID.
        ''' </summary>
        Private Shared Function ReadLockerHeader(ByVal FileName As String, ByRef MYPWD_DEC As LicenseData) As Boolean
            Dim Blocks As HeaderBlocks
            Dim iFormat As Integer
            Dim byRead() As Byte
            Dim bErr As Boolean
            Dim Header As LicenseHeader
            Dim nLoop As Integer
            Dim nLenToDive As Short
            Dim Loop1 As Integer
            Dim i As Integer
            Dim bResult As Boolean = False

            iFormat = 100
            Header = Nothing
            Blocks = Nothing
            nLenToDive = 0
            Dim byText() As Byte = Nothing
            byRead = Nothing
            bErr = False
            Dim FS1 As New System.IO.FileStream(FileName, FileMode.Open, FileAccess.Read)
            Dim BR1 As New System.IO.BinaryReader(FS1)

            Try
                Header.FormatCode = BR1.ReadInt16

                ' ReDim takes an upper bound, so a prefix of n gives an n+1 byte slice; for
                ' example, 4 gives a 5-byte key slice.
                nLenToDive = BR1.ReadInt16
                ReDim Blocks.KeyBlock(nLenToDive)

                nLenToDive = BR1.ReadInt16
                ReDim Blocks.NameBlock(nLenToDive)

                nLenToDive = BR1.ReadInt16
                ReDim Blocks.ProductBlock(nLenToDive)

                nLenToDive = BR1.ReadInt16
                ReDim Blocks.DateBlock(nLenToDive)

                nLenToDive = BR1.ReadInt16
                ReDim Blocks.FlagBlock(nLenToDive)

                nLenToDive = BR1.ReadInt16
                ' A module count of n gives n+1 entries. Entry 0 stays empty; only entries 1 to n
                ' read a length prefix and receive data.
                ReDim Blocks.ModuleBlocks(nLenToDive)

                For Loop1 = 1 To Blocks.ModuleBlocks.Length - 1
                    nLenToDive = BR1.ReadInt16
                    ReDim Blocks.ModuleBlocks(Loop1).Data(nLenToDive)
                Next

                nLenToDive = BR1.ReadInt16
                ReDim Blocks.SignatureBlock(nLenToDive)

                nLenToDive = BR1.ReadInt16
                ReDim Blocks.PayloadBlock(nLenToDive)

                ' Allocates remaining+2 bytes but asks ReadBytes for remaining+1. ReadBytes stops
                ' at end of file, so byText ends up holding exactly the rest of the file.
                ReDim byText(CInt(FS1.Length - FS1.Position + 1))
                byText = BR1.ReadBytes(byText.Length - 1)

            Catch ex As Exception
                bErr = True
            Finally
                BR1.Close()
                FS1.Close()
            End Try

            ' A read error leaves bResult False, and a FormatCode other than 100 also falls
            ' through to False.
            If bErr Then
            ElseIf Header.FormatCode = iFormat Then
                ' Descrambling keeps every second byte, walking backwards from the second-to-last
                ' one. For example, with 9 remaining bytes b0..b8, byRead gets upper bound
                ' CInt(8/2-1)=3 and is filled with b7, b5, b3, b1.
                ReDim byRead(CInt((byText.Length - 1) / 2 - 1))

                Loop1 = 0
                For nLoop = UBound(byText) - 1 To 0 Step -2
                    byRead(Loop1) = byText(nLoop)
                    Loop1 += 1
                Next

                Try
                    nLoop = 0
                    ' nLoop is a single cursor through byRead shared by all slices, so these loops
                    ' must run in the same order as the length prefixes. Too few descrambled bytes
                    ' throws and ends in False.
                    For Loop1 = 0 To UBound(Blocks.KeyBlock)
                        Blocks.KeyBlock(Loop1) = byRead(nLoop)
                        nLoop = nLoop + 1
                    Next

                    For Loop1 = 0 To UBound(Blocks.NameBlock)
                        Blocks.NameBlock(Loop1) = byRead(nLoop)
                        nLoop = nLoop + 1
                    Next

                    For Loop1 = 0 To UBound(Blocks.ProductBlock)
                        Blocks.ProductBlock(Loop1) = byRead(nLoop)
                        nLoop = nLoop + 1
                    Next

                    For Loop1 = 0 To UBound(Blocks.DateBlock)
                        Blocks.DateBlock(Loop1) = byRead(nLoop)
                        nLoop = nLoop + 1
                    Next

                    For Loop1 = 0 To UBound(Blocks.FlagBlock)
                        Blocks.FlagBlock(Loop1) = byRead(nLoop)
                        nLoop = nLoop + 1
                    Next

                    For i = 1 To UBound(Blocks.ModuleBlocks)
                        For Loop1 = 0 To UBound(Blocks.ModuleBlocks(i).Data)
                            Blocks.ModuleBlocks(i).Data(Loop1) = byRead(nLoop)
                            nLoop = nLoop + 1
                        Next
                    Next

                    For Loop1 = 0 To UBound(Blocks.SignatureBlock)
                        Blocks.SignatureBlock(Loop1) = byRead(nLoop)
                        nLoop = nLoop + 1
                    Next

                    For Loop1 = 0 To UBound(Blocks.PayloadBlock)
                        Blocks.PayloadBlock(Loop1) = byRead(nLoop)
                        nLoop = nLoop + 1
                    Next
                Catch ex As Exception
                    bErr = True
                End Try

                If bErr Then
                    Return bResult
                End If

                Try
                    ' Each slice is decoded with the system default encoding and converted with VB
                    ' conversion functions, so non-numeric text or an unparseable date returns
                    ' False. Slices map to fields as follows: DateBlock to Flags, FlagBlock to
                    ' Version, SignatureBlock to IssueDate and PayloadBlock to Tier.
                    Header.StatusCode = CShort(Trim(System.Text.Encoding.Default.GetString(Blocks.KeyBlock)))
                    Header.LicenseeName = Trim(System.Text.Encoding.Default.GetString(Blocks.NameBlock))
                    Header.ProductCode = Trim(System.Text.Encoding.Default.GetString(Blocks.ProductBlock))
                    Header.Flags = CInt(System.Text.Encoding.Default.GetString(Blocks.DateBlock))
                    Header.Version = CShort(System.Text.Encoding.Default.GetString(Blocks.FlagBlock))
                    ' Has the same upper bound as ModuleBlocks, and element 0 stays 0.
                    ReDim Header.ModuleIds(UBound(Blocks.ModuleBlocks))
                    For Loop1 = 1 To UBound(Blocks.ModuleBlocks)
                        Header.ModuleIds(Loop1) = CInt(System.Text.Encoding.Default.GetString(Blocks.ModuleBlocks(Loop1).Data))
                    Next
                    Header.IssueDate = CDate(System.Text.Encoding.Default.GetString(Blocks.SignatureBlock))
                    Header.Tier = CShort(System.Text.Encoding.Default.GetString(Blocks.PayloadBlock))
                Catch ex As Exception
                    bErr = True
                End Try

                If bErr Then
                    Return bResult
                End If

                ' An accepted header locker gets FormatCode LOCKERTYPE_FILE and Revision 0, so
                ' later code sees the same shape as a body locker with mode 0.
                If Header.StatusCode = LOCKER_STATUS_VALID Then
                    MYPWD_DEC.FormatCode = LOCKERTYPE_FILE
                    MYPWD_DEC.StatusCode = Header.StatusCode
                    MYPWD_DEC.LicenseeName = Header.LicenseeName
                    MYPWD_DEC.ProductCode = Header.ProductCode
                    MYPWD_DEC.Flags = Header.Flags
                    MYPWD_DEC.Version = Header.Version
                    MYPWD_DEC.ModuleIds = Header.ModuleIds
                    MYPWD_DEC.IssueDate = Header.IssueDate
                    MYPWD_DEC.Tier = Header.Tier
                    MYPWD_DEC.Revision = 0
                    bResult = True
                End If
            End If

            Return bResult
        End Function

        ''' <summary>
        ''' Parses a LOCKERTYPE_FILE locker using the same layout and descrambling as
        ''' ReadLockerHeader, plus one extra prefix and slice, the trailer, which becomes Revision.
        ''' It writes straight into MYPWD_DEC, so a failure can leave that structure partly filled.
        ''' ReadElectronicLocker then discards it.
        ''' </summary>
        Private Shared Function ReadLockerBody(ByVal FileName As String, ByRef MYPWD_DEC As LicenseData) As Boolean
            Dim Blocks As BodyBlocks
            Dim byRead() As Byte
            Dim bErr As Boolean
            Dim nLoop As Integer
            Dim nLenToDive As Short
            Dim Loop1 As Integer
            Dim i As Integer
            Dim bResult As Boolean = False

            Blocks = Nothing
            nLenToDive = 0
            Dim byText() As Byte = Nothing
            byRead = Nothing
            bErr = False
            Dim FS1 As New System.IO.FileStream(FileName, FileMode.Open, FileAccess.Read)
            Dim BR1 As New System.IO.BinaryReader(FS1)

            Try
                MYPWD_DEC.FormatCode = BR1.ReadInt16

                nLenToDive = BR1.ReadInt16
                ReDim Blocks.KeyBlock(nLenToDive)

                nLenToDive = BR1.ReadInt16
                ReDim Blocks.NameBlock(nLenToDive)

                nLenToDive = BR1.ReadInt16
                ReDim Blocks.ProductBlock(nLenToDive)

                nLenToDive = BR1.ReadInt16
                ReDim Blocks.DateBlock(nLenToDive)

                nLenToDive = BR1.ReadInt16
                ReDim Blocks.FlagBlock(nLenToDive)

                nLenToDive = BR1.ReadInt16
                ReDim Blocks.ModuleBlocks(nLenToDive)

                For Loop1 = 1 To Blocks.ModuleBlocks.Length - 1
                    nLenToDive = BR1.ReadInt16
                    ReDim Blocks.ModuleBlocks(Loop1).Data(nLenToDive)
                Next

                nLenToDive = BR1.ReadInt16
                ReDim Blocks.SignatureBlock(nLenToDive)

                nLenToDive = BR1.ReadInt16
                ReDim Blocks.PayloadBlock(nLenToDive)

                ' The trailer prefix follows the payload prefix, so its slice is cut last from the
                ' descrambled bytes.
                nLenToDive = BR1.ReadInt16
                ReDim Blocks.TrailerBlock(nLenToDive)

                ReDim byText(CInt(FS1.Length - FS1.Position + 1))
                byText = BR1.ReadBytes(byText.Length - 1)

            Catch ex As Exception
                bErr = True
            Finally
                BR1.Close()
                FS1.Close()
            End Try

            If bErr Then
            ElseIf MYPWD_DEC.FormatCode = LOCKERTYPE_FILE Then
                ' Uses the same descrambling as ReadLockerHeader: every second byte, walking
                ' backwards from the second-to-last one.
                ReDim byRead(CInt((byText.Length - 1) / 2 - 1))

                Loop1 = 0
                For nLoop = UBound(byText) - 1 To 0 Step -2
                    byRead(Loop1) = byText(nLoop)
                    Loop1 += 1
                Next

                Try
                    nLoop = 0
                    For Loop1 = 0 To UBound(Blocks.KeyBlock)
                        Blocks.KeyBlock(Loop1) = byRead(nLoop)
                        nLoop = nLoop + 1
                    Next

                    For Loop1 = 0 To UBound(Blocks.NameBlock)
                        Blocks.NameBlock(Loop1) = byRead(nLoop)
                        nLoop = nLoop + 1
                    Next

                    For Loop1 = 0 To UBound(Blocks.ProductBlock)
                        Blocks.ProductBlock(Loop1) = byRead(nLoop)
                        nLoop = nLoop + 1
                    Next

                    For Loop1 = 0 To UBound(Blocks.DateBlock)
                        Blocks.DateBlock(Loop1) = byRead(nLoop)
                        nLoop = nLoop + 1
                    Next

                    For Loop1 = 0 To UBound(Blocks.FlagBlock)
                        Blocks.FlagBlock(Loop1) = byRead(nLoop)
                        nLoop = nLoop + 1
                    Next

                    For i = 1 To UBound(Blocks.ModuleBlocks)
                        For Loop1 = 0 To UBound(Blocks.ModuleBlocks(i).Data)
                            Blocks.ModuleBlocks(i).Data(Loop1) = byRead(nLoop)
                            nLoop = nLoop + 1
                        Next
                    Next

                    For Loop1 = 0 To UBound(Blocks.SignatureBlock)
                        Blocks.SignatureBlock(Loop1) = byRead(nLoop)
                        nLoop = nLoop + 1
                    Next

                    For Loop1 = 0 To UBound(Blocks.PayloadBlock)
                        Blocks.PayloadBlock(Loop1) = byRead(nLoop)
                        nLoop = nLoop + 1
                    Next

                    For Loop1 = 0 To UBound(Blocks.TrailerBlock)
                        Blocks.TrailerBlock(Loop1) = byRead(nLoop)
                        nLoop = nLoop + 1
                    Next
                Catch ex As Exception
                    bErr = True
                End Try

                If bErr Then
                    Return bResult
                End If

                Try
                    MYPWD_DEC.StatusCode = CShort(Trim(System.Text.Encoding.Default.GetString(Blocks.KeyBlock)))
                    MYPWD_DEC.LicenseeName = Trim(System.Text.Encoding.Default.GetString(Blocks.NameBlock))
                    MYPWD_DEC.ProductCode = Trim(System.Text.Encoding.Default.GetString(Blocks.ProductBlock))
                    MYPWD_DEC.Flags = CInt(System.Text.Encoding.Default.GetString(Blocks.DateBlock))
                    MYPWD_DEC.Version = CShort(System.Text.Encoding.Default.GetString(Blocks.FlagBlock))
                    ReDim MYPWD_DEC.ModuleIds(UBound(Blocks.ModuleBlocks))
                    For Loop1 = 1 To UBound(Blocks.ModuleBlocks)
                        MYPWD_DEC.ModuleIds(Loop1) = CInt(System.Text.Encoding.Default.GetString(Blocks.ModuleBlocks(Loop1).Data))
                    Next
                    MYPWD_DEC.IssueDate = CDate(System.Text.Encoding.Default.GetString(Blocks.SignatureBlock))
                    MYPWD_DEC.Tier = CShort(System.Text.Encoding.Default.GetString(Blocks.PayloadBlock))
                    ' VerifyLicense copies Revision into mMode, so this trailer text decides
                    ' IsLicenseTypeTwo and IsLicenseTypeFour.
                    MYPWD_DEC.Revision = CShort(System.Text.Encoding.Default.GetString(Blocks.TrailerBlock))
                Catch ex As Exception
                    bErr = True
                End Try

                If bErr Then
                    Return bResult
                End If

                ' Only the status is checked here; VerifyLicense matches the record against the
                ' native read and the product.
                If MYPWD_DEC.StatusCode = LOCKER_STATUS_VALID Then
                    bResult = True
                End If
            End If

            Return bResult
        End Function

        ''' <summary>
        ''' Must run before the other Friend methods. It sets SysData, resolves mLockerFile, and
        ''' allocates mAryAllowMPID and mAryMPList, which the other methods index without checks. It
        ''' always returns True.
        ''' </summary>
        Friend Shared Function InitializeProduct(ByVal lMPID As Long, ByVal sMPName As String, _
                    ByVal iBranch As Integer, ByVal iSeq As Integer, ByVal iMPVersion As Integer, _
                    ByVal bAllowExeFlag As Boolean, ByVal sFilePath As String) As Boolean
            Dim bResult As Boolean = True

            SysData.ProductId = lMPID
            SysData.ProductName = sMPName & StringTable.GetText109() & Format(iBranch, "") & StringTable.DecodeAt242Len2() & Format(iSeq, StringTable.ReadSegment136())
            ' Combines branch and sequence into one number; for example, branch 3 and sequence 7
            ' give 307. VerifyLicense requires the locker's Version to equal this value.
            SysData.VersionCode = iBranch * 100 + iSeq
            SysData.Edition = iMPVersion
            SysData.IsTrial = bAllowExeFlag
            SysData.Label = sFilePath

            mLockerFile = sFilePath
            ' Makes sure the path ends with the separator string from StringTable before a file
            ' name is appended.
            If Right(mLockerFile, 1) <> StringTable.ReadStringAt4174Length2() Then
                mLockerFile = mLockerFile & StringTable.ReadStringAt4174Length2()
            End If
            ' Dir returns the first file matching the folder, product id and suffix pattern, or an
            ' empty string. With no match, mLockerFile stays just the folder, and
            ' ReadElectronicLocker later fails its file check.
            mLockerFile = mLockerFile & Dir(mLockerFile & CStr(lMPID) & StringTable.GetText104(), FileAttribute.Normal)

            ' Clears allowed modules and registered names from any earlier verification; both
            ' arrays keep only the unused slot 0.
            mSubMpNo = 0
            ReDim mAryAllowMPID(mSubMpNo)
            ReDim mAryMPList(0)

            Return bResult
        End Function

        ''' <summary>
        ''' Adds a module id and name only once. A duplicate id returns False and keeps the first
        ''' name. Requires InitializeProduct to have allocated mAryMPList.
        ''' </summary>
        Friend Shared Function RegisterKey(ByVal lMPID As Long, ByVal sMPName As String) As Boolean
            Dim i As Integer
            Dim bExit As Boolean
            Dim bResult As Boolean = False

            bExit = False
            For i = 1 To mAryMPList.Length - 1
                If mAryMPList(i).Key = lMPID Then
                    bExit = True
                    Exit For
                End If
            Next

            If Not bExit Then
                ' Grows the list by one while keeping earlier entries; for example, length 1 (slot
                ' 0 only) becomes 2, and the new entry goes in slot 1.
                ReDim Preserve mAryMPList(mAryMPList.Length)
                mAryMPList(mAryMPList.Length - 1).Key = lMPID
                mAryMPList(mAryMPList.Length - 1).Value = sMPName
                bResult = True
            End If

            Return bResult
        End Function

        ''' <summary>
        ''' Runs the native read, an optional per-licensee locker name, the locker read, the
        ''' cross-check, and then publishes the results. Each failing step shows its own message
        ''' unless bNotShowMsg is set, and returns False. Only full success fills the allowed
        ''' modules, product code, issue date and mode.
        ''' </summary>
        Friend Shared Function VerifyLicense(Optional ByVal bNotShowMsg As Boolean = False) As Boolean
            Dim bResult As Boolean
            Dim iErrCode As Short
            Dim bValid As Boolean
            Dim i As Integer

            iErrCode = 0
            bResult = False

            If Not ReadHaspLocker(bNotShowMsg, iErrCode) Then
                If Not bNotShowMsg Then
                    ' An error code of 0 means the failure came from an exception rather than a
                    ' non-zero login or read code, so the generic message is shown.
                    If iErrCode = 0 Then
                        MsgBox(StringTable.GetText112() & SysData.ProductName & StringTable.GetText113(), MsgBoxStyle.Exclamation, SysData.ProductName)
                    Else
                        MsgBox(StringTable.GetText114() & CStr(iErrCode) & StringTable.GetText115() & SysData.ProductName & StringTable.GetText113(), MsgBoxStyle.Exclamation, SysData.ProductName)
                    End If
                End If
            Else
                ' If a file exists at the current path plus a separator string plus the licensee
                ' name from the native read, that file is used instead. mLockerFile keeps the
                ' longer name afterwards.
                If Dir(mLockerFile & StringTable.DecodeAt242Len2() & Trim(MYPWD_DONGLE.LicenseeName), FileAttribute.Normal) <> "" Then
                    mLockerFile = mLockerFile & StringTable.DecodeAt242Len2() & Trim(MYPWD_DONGLE.LicenseeName)
                End If

                If Not ReadElectronicLocker(mLockerFile) Then
                    If Not bNotShowMsg Then
                        MsgBox(StringTable.GetText112() & SysData.ProductName & StringTable.GetText116(), MsgBoxStyle.Exclamation, SysData.ProductName)
                    End If
                Else
                    ' Tier is loaded first from the stored setting, falling back to a StringTable
                    ' default; on success, Edition replaces it below.
                    MYPWD_ELOCKER.Tier = CShort(GetSetting(StringTable.GetText117(), SysData.ProductName, StringTable.GetText118(), StringTable.DecodeAt32Len2()))
                    bValid = False
                    If Trim(MYPWD_ELOCKER.LicenseeName) = Trim(MYPWD_DONGLE.LicenseeName) Then
                        If Trim(MYPWD_ELOCKER.ProductCode) = Trim(MYPWD_DONGLE.ProductCode) Then
                            ' Locker and native record must agree on licensee, product code and
                            ' Flags. That Flags must equal the ProductId given to
                            ' InitializeProduct, and the locker Version must equal VersionCode.
                            ' For example, ProductId 5012 needs Flags 5012 on both sides.
                            If MYPWD_ELOCKER.Flags = MYPWD_DONGLE.Flags AndAlso SysData.ProductId = MYPWD_ELOCKER.Flags AndAlso SysData.ProductId = MYPWD_DONGLE.Flags AndAlso SysData.VersionCode = MYPWD_ELOCKER.Version Then
                                bValid = True
                            End If
                        End If
                    End If

                    If Not bValid Then
                        If Not bNotShowMsg Then
                            MsgBox(StringTable.GetText112() & SysData.ProductName & StringTable.GetText119(), MsgBoxStyle.Exclamation, SysData.ProductName)
                        End If
                    Else
                        MYPWD_ELOCKER.Tier = CShort(SysData.Edition)
                        ' Writes the Edition-based tier back to the stored setting under the
                        ' product name.
                        SaveSetting(StringTable.GetText117(), SysData.ProductName, StringTable.GetText118(), CStr(MYPWD_ELOCKER.Tier))
                        ' Copies ids 1 to n, leaving slot 0 at 0; HasRecord's downward search
                        ' stops at 1, so it never tests that slot.
                        mSubMpNo = UBound(MYPWD_ELOCKER.ModuleIds)
                        ReDim mAryAllowMPID(mSubMpNo)
                        For i = 1 To mSubMpNo
                            mAryAllowMPID(i) = MYPWD_ELOCKER.ModuleIds(i)
                        Next
                        mProductCode = Trim(MYPWD_ELOCKER.ProductCode)
                        mIssueDate = MYPWD_ELOCKER.IssueDate
                        ' Header-format lockers always carry Revision 0, so only body-format
                        ' lockers can set mode 2 or 4.
                        mMode = MYPWD_ELOCKER.Revision
                        bResult = True
                    End If
                End If
            End If

            Return bResult
        End Function

        ''' <summary>
        ''' Returns True for any argument.
        ''' </summary>
        Friend Shared Function AllowAccess(Optional ByVal bNotShowMsg As Boolean = False) As Boolean
            Dim bResult As Boolean = True
            Return bResult
        End Function

        ''' <summary>
        ''' Searches the allowed ids from the top down. With no match, the loop ends with i at 0, so
        ''' i &gt; 0 means found. For example, with ids 10, 20, 30 in slots 1 to 3, asking for 20
        ''' stops at i = 2 and returns True. Before a successful VerifyLicense, mSubMpNo is 0 and
        ''' every id is refused.
        ''' </summary>
        Friend Shared Function HasRecord(ByVal iMPID As Integer, Optional ByVal bShowMsg As Boolean = False) As Boolean
            Dim i As Integer
            Dim bResult As Boolean

            For i = mSubMpNo To 1 Step -1
                If mAryAllowMPID(i) = iMPID Then
                    Exit For
                End If
            Next
            bResult = i > 0

            ' The message appears only when it was requested and access is refused.
            If bShowMsg And Not bResult Then
                Dim sMPName As String = ""
                For i = 1 To mAryMPList.Length - 1
                    If mAryMPList(i).Key = iMPID Then
                        sMPName = mAryMPList(i).Value
                        Exit For
                    End If
                Next

                ' Ids never passed to RegisterKey get a generic message; registered ids get a
                ' message built around their name.
                If sMPName = "" Then
                    MessageBox.Show(StringTable.GetText105(), SysData.ProductName, MessageBoxButtons.OK, MessageBoxIcon.Exclamation)
                Else
                    MessageBox.Show(StringTable.GetText106() & sMPName & StringTable.GetText107(), SysData.ProductName, MessageBoxButtons.OK, MessageBoxIcon.Exclamation)
                End If
            End If

            Return bResult
        End Function

        ''' <summary>
        ''' Returns Nothing until VerifyLicense succeeds.
        ''' </summary>
        Friend Shared Function GetCurrentProductCode() As String
            Dim tsProductCode As String = mProductCode
            Return tsProductCode
        End Function

        ''' <summary>
        ''' Returns the default Date until VerifyLicense succeeds.
        ''' </summary>
        Friend Shared Function GetIssueDate() As Date
            Return mIssueDate
        End Function

        ''' <summary>
        ''' True only when the verified locker's Revision was 2.
        ''' </summary>
        Friend Shared Function IsLicenseTypeTwo() As Boolean
            If mMode = 2 Then
                Return True
            Else
                Return False
            End If
        End Function

        ''' <summary>
        ''' True only when the verified locker's Revision was 4.
        ''' </summary>
        Friend Shared Function IsLicenseTypeFour() As Boolean
            If mMode = 4 Then
                Return True
            Else
                Return False
            End If
        End Function

    End Class
End Namespace
