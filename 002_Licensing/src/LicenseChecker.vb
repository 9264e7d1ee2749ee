Imports System.Text
Imports System.IO

' License Control Code
Friend Class LicenseChecker
   ''' <summary>
   ''' Value 110 is the format word that ReadLicenceFileV110 requires at the start of the file.
   ''' ReadLicenceFileV100 also writes it into the Format field of every record it accepts, so both
   ''' readers hand back the same format code.
   ''' </summary>
   Private Const SWCHK_FILEID_LICENSE_NEW As Short = 110
   ''' <summary>
   ''' Value 300 must appear as the decoded marker field of a licence file. Both readers reject any
   ''' file whose first key field decodes to another number.
   ''' </summary>
   Private Const SWCHK_FILEID_LICENSENOTHASP_NEW As Short = 300

   'Login to the dongle
   Private Declare Function HaspLogin Lib "Genuine.dll" (ByVal bHaspLoginNumber As Short) As Short

   'Log out from the dongle
   Private Declare Function HaspLogout Lib "Genuine.dll" () As Short

   'Read the dongle memory
   Private Declare Function HaspRead Lib "Genuine.dll" (ByRef bDataBuffer As Byte) As Short

   ''' <summary>
   ''' ReadHaspInfo calls this with 11 (HaspType 1 plus 10) before it logs in, so the type is always
   ''' set before the dongle is used.
   ''' </summary>
   Private Declare Sub SetHaspType Lib "Genuine.dll" (ByVal bCurrentHaspType As Short)

   ' State variables
   ' Copy of the license file
   Private Shared LicenceInfo As LicenseRecord
   ' Copy of the dongle data
   Private Shared RecentLicenseInfo As LicenseRecord
   ''' <summary>
   ''' SetSession builds this path as the licence folder, a separator, the session id and a suffix
   ''' from ab. Validate may then extend it with the dongle's product code before IsHaspLicence
   ''' opens it.
   ''' </summary>
   Private Shared LicenceFileText As String
   ''' <summary>
   ''' Slot 0 is an unused placeholder, so entries start at index 1. RegisterKey appends key/owner
   ''' pairs here, and CheckKey looks up an owner when a key is missing.
   ''' </summary>
   Private Shared ProductDisables() As KeyEntry
   ''' <summary>
   ''' LastLimitIndex is the highest valid index in LastProductsArr, whose slot 0 is unused. A value
   ''' of 0, as left by SetSession, means no key is granted.
   ''' </summary>
   Private Shared LastLimitIndex As Integer
   Private Shared LastProductsArr() As Long
   ''' <summary>
   ''' SetSession fills this session state. Its SessionText is the caption of every message box, and
   ''' its SessionId and SessionCode are matched against the licence in Validate.
   ''' </summary>
   Private Shared LastPrivateProperty As SessionState
   ''' <summary>
   ''' These three fields are copied only by a successful Validate. The getter functions at the end
   ''' of the class return them.
   ''' </summary>
   Private Shared CurrentLicenceText As String
   Private Shared LastModDate As Date
   Private Shared LastPropertyVersion As Integer

   '--------------------
   Private Shared Function IsHaspLicence(ByVal fName As String) As Boolean
      Dim bMajorNo As Short
      Dim LicType As LicenseRecord
      Dim bError As Boolean
      Dim IsHasp As Boolean = False
      LicType = Nothing

      IsHasp = False
      If fName <> "" Then
         If My.Computer.FileSystem.FileExists(fName) Then
            bError = False
            Dim FHasp As New FileStream(fName, FileMode.Open, FileAccess.Read)
            Dim bsHasp As New BinaryReader(FHasp)
            ' A file shorter than two bytes makes ReadInt16 throw. The Catch turns that into a
            ' False result, and Finally closes the reader and the stream in every case.
            Try
               '  read the first short (of two bytes)
               bMajorNo = bsHasp.ReadInt16
            Catch ex As Exception
               bError = True
            Finally
               bsHasp.Close()
               FHasp.Close()
            End Try
            If bError = False Then
               Select Case bMajorNo
                  Case 100
                     IsHasp = ReadLicenceFileV100(fName, LicType)
                  Case 110
                     IsHasp = ReadLicenceFileV110(fName, LicType)
                  Case Else
                     IsHasp = True
               End Select
            End If
         End If
      End If

      ' Shared LicenceInfo is replaced only on success, so a failed check leaves the previously
      ' loaded record in place.
      If IsHasp = True Then
         LicenceInfo = LicType
      End If

      Return IsHasp
   End Function

   '----------------
   Private Shared Function ReadHaspInfo(Optional ByVal Silent As Boolean = False, Optional ByRef ErrorCode As Short = 0) As Boolean
      Dim CoHaspHardwareInfo As Byte()
      Dim LoginResult, HaspType, HaspVer As Short
      Dim IsFileHasInfo As Boolean = False

      Try
         HaspType = 1
         SetHaspType(CShort(HaspType + 10))

         LoginResult = HaspLogin(&H8001S)

         Select Case LoginResult
            Case 0
               ReDim CoHaspHardwareInfo(111)
            Case Else
               ErrorCode = LoginResult
               ' On a failed login, Exit Try skips the read and the logout, since no session was
               ' opened.
               Exit Try
         End Select

         ' The block is handed over by passing its first element by reference. A status of 0 means
         ' the buffer holds data that can be parsed.
         HaspVer = HaspRead(CoHaspHardwareInfo(0))

         Select Case HaspVer
            Case 0
               ' The layout is: bytes 0-1 are the marker Int16, bytes 2-9 are an 8-byte product
               ' code, bytes 10-59 are a 50-byte customer name, and bytes 60-63 are the serial
               ' Int32. The two text fields are decoded with the system default code page and
               ' trimmed.
               RecentLicenseInfo.Marker = BitConverter.ToInt16(CoHaspHardwareInfo, 0)
               RecentLicenseInfo.ProductCode = Trim(Encoding.Default.GetString(CoHaspHardwareInfo, 2, 8))
               RecentLicenseInfo.CustomerName = Trim(Encoding.Default.GetString(CoHaspHardwareInfo, 10, 50))
               RecentLicenseInfo.Serial = BitConverter.ToInt32(CoHaspHardwareInfo, 60)
               IsFileHasInfo = True
            Case Else
               ErrorCode = HaspVer
         End Select

         HaspLogout()
      Catch ex As Exception
         If Not Silent Then
            MessageBox.Show(ex.Message.ToString(), LastPrivateProperty.SessionText, MessageBoxButtons.OK, MessageBoxIcon.Hand)
         End If
         IsFileHasInfo = False
      End Try

      Return IsFileHasInfo
   End Function

   '-------------------
   Private Shared Function ReadLicenceFileV100(ByVal fName As String, ByRef Record As LicenseRecord) As Boolean
      Dim FileData As LicenseData
      Dim Version As Integer
      Dim LicenceKey As Byte()
      Dim sts2 As Boolean
      Dim Header As LicenseHeader
      Dim licCount As Integer
      Dim bMajorNo As Short
      Dim i, X As Integer
      Dim IsFileHasInfo As Boolean = False

      Version = 100
      Header = Nothing
      FileData = Nothing
      bMajorNo = 0
      Dim LicenceTextBlock As Byte() = Nothing
      LicenceKey = Nothing
      sts2 = False

      Dim fl As New FileStream(fName, FileMode.Open, FileAccess.Read)
      Dim bs As New BinaryReader(fl)

      Try
         Header.FormatVersion = bs.ReadInt16
         bMajorNo = bs.ReadInt16
         ReDim FileData.KeyData(bMajorNo)
         bMajorNo = bs.ReadInt16
         ReDim FileData.NameData(bMajorNo)
         bMajorNo = bs.ReadInt16
         ReDim FileData.CustomerData(bMajorNo)
         bMajorNo = bs.ReadInt16
         ReDim FileData.ExpiryData(bMajorNo)
         bMajorNo = bs.ReadInt16
         ReDim FileData.FlagData(bMajorNo)
         bMajorNo = bs.ReadInt16
         ' The stored section count is also an upper bound. Section 0 is left empty, and one Int16
         ' size is read for each of sections 1 to that bound.
         ReDim FileData.Sections(bMajorNo)
         For i = 1 To FileData.Sections.Length - 1
            bMajorNo = bs.ReadInt16
            ReDim FileData.Sections(i).Data(bMajorNo)
         Next i
         bMajorNo = bs.ReadInt16
         ReDim FileData.ChecksumData(bMajorNo)
         bMajorNo = bs.ReadInt16
         ReDim FileData.TrailerData(bMajorNo)

         ' The buffer is sized to the remaining bytes plus two. ReadBytes then returns at most the
         ' remaining bytes, replacing the array. For example, 10 bytes left gives a 12-element
         ' array, ReadBytes(11), and a 10-byte result.
         ReDim LicenceTextBlock(CInt(fl.Length - fl.Position + 1))
         LicenceTextBlock = bs.ReadBytes(LicenceTextBlock.Length - 1)
      Catch ex As Exception
         sts2 = True
      Finally
         bs.Close()
         fl.Close()
      End Try

      ' Any read error ends with False. A file whose format word is not 100 also falls through to
      ' False.
      If sts2 = True Then
      ElseIf Header.FormatVersion = Version Then
         ' The key keeps every second byte, walking backwards from the second-to-last byte. For a
         ' 10-byte block, (9/2 - 1) = 3.5 rounds to 4, so 5 bytes are taken from indices 8, 6, 4,
         ' 2 and 0, in that order.
         ReDim LicenceKey(CInt((LicenceTextBlock.Length - 1) / 2 - 1))
         i = 0
         For licCount = UBound(LicenceTextBlock) - 1 To 0 Step -2
            LicenceKey(i) = LicenceTextBlock(licCount)
            i += 1
         Next

         ' split the key
         Try
            ' Fields are cut from the key one after another in header order, using the running
            ' offset licCount. A key too short for the declared sizes throws, and the Catch turns
            ' that into a rejection.
            licCount = 0
            For i = 0 To UBound(FileData.KeyData)
               FileData.KeyData(i) = LicenceKey(licCount)
               licCount += 1
            Next
            For i = 0 To UBound(FileData.NameData)
               FileData.NameData(i) = LicenceKey(licCount)
               licCount += 1
            Next
            For i = 0 To UBound(FileData.CustomerData)
               FileData.CustomerData(i) = LicenceKey(licCount)
               licCount += 1
            Next
            For i = 0 To UBound(FileData.ExpiryData)
               FileData.ExpiryData(i) = LicenceKey(licCount)
               licCount += 1
            Next
            For i = 0 To UBound(FileData.FlagData)
               FileData.FlagData(i) = LicenceKey(licCount)
               licCount += 1
            Next
            For X = 1 To UBound(FileData.Sections)
               For i = 0 To UBound(FileData.Sections(X).Data)
                  FileData.Sections(X).Data(i) = LicenceKey(licCount)
                  licCount += 1
               Next
            Next
            For i = 0 To UBound(FileData.ChecksumData)
               FileData.ChecksumData(i) = LicenceKey(licCount)
               licCount += 1
            Next
            For i = 0 To UBound(FileData.TrailerData)
               FileData.TrailerData(i) = LicenceKey(licCount)
               licCount += 1
            Next
         Catch exp As Exception
            sts2 = True
         End Try

         If Not sts2 Then
            Try
               ' Each field holds decimal or date text. Non-numeric text or a malformed date makes
               ' CShort, CInt or CDate throw, which rejects the file. KeyValues slot 0 stays 0,
               ' matching the unused section 0.
               Header.ValidMarker = CShort(Trim(Encoding.Default.GetString(FileData.KeyData)))
               Header.ProductCode = Trim(Encoding.Default.GetString(FileData.NameData))
               Header.CustomerCode = Trim(Encoding.Default.GetString(FileData.CustomerData))
               Header.Flags = CInt(Encoding.Default.GetString(FileData.ExpiryData))
               Header.Edition = CShort(Encoding.Default.GetString(FileData.FlagData))
               ReDim Header.KeyValues(UBound(FileData.Sections))
               For i = 1 To UBound(FileData.Sections)
                  Header.KeyValues(i) = CInt(Encoding.Default.GetString(FileData.Sections(i).Data))
               Next
               Header.ExpiryDate = CDate(Encoding.Default.GetString(FileData.ChecksumData))
               Header.Status = CShort(Encoding.Default.GetString(FileData.TrailerData))
            Catch exp As Exception
               sts2 = True
            End Try

            If Not sts2 Then
               ' Header fields map onto the record by position. Format is set to 110 and Flags to
               ' 0, so a version-100 licence leaves LastPropertyVersion at 0 and neither edition
               ' check succeeds.
               If Header.ValidMarker = SWCHK_FILEID_LICENSENOTHASP_NEW Then
                  Record.Format = SWCHK_FILEID_LICENSE_NEW
                  Record.Marker = Header.ValidMarker
                  Record.ProductCode = Header.ProductCode
                  Record.CustomerName = Header.CustomerCode
                  Record.Serial = Header.Flags
                  Record.Revision = Header.Edition
                  Record.KeyValues = Header.KeyValues
                  Record.ExpiryDate = Header.ExpiryDate
                  Record.EditionCode = Header.Status
                  Record.Flags = 0
                  IsFileHasInfo = True
               End If
            End If
         End If
      End If

      Return IsFileHasInfo
   End Function

   '--------------------------------
   Private Shared Function ReadLicenceFileV110(ByVal fName As String, ByRef Record As LicenseRecord) As Boolean
      Dim FileData As LicenseDataAlt
      Dim LicenceKey As Byte()
      Dim sts2 As Boolean
      Dim licCount As Integer
      Dim bMajorNo As Short
      Dim i, X As Integer
      Dim IsFileHasInfo As Boolean = False

      FileData = Nothing
      bMajorNo = 0
      Dim LicenceTextBlock As Byte() = Nothing
      LicenceKey = Nothing
      sts2 = False

      Dim fl As New FileStream(fName, FileMode.Open, FileAccess.Read)
      Dim bs As New BinaryReader(fl)

      Try
         Record.Format = bs.ReadInt16
         bMajorNo = bs.ReadInt16
         ReDim FileData.KeyData(bMajorNo)
         bMajorNo = bs.ReadInt16
         ReDim FileData.NameData(bMajorNo)
         bMajorNo = bs.ReadInt16
         ReDim FileData.CustomerData(bMajorNo)
         bMajorNo = bs.ReadInt16
         ReDim FileData.ExpiryData(bMajorNo)
         bMajorNo = bs.ReadInt16
         ReDim FileData.FlagData(bMajorNo)
         bMajorNo = bs.ReadInt16
         ReDim FileData.Sections(bMajorNo)
         For i = 1 To FileData.Sections.Length - 1
            bMajorNo = bs.ReadInt16
            ReDim FileData.Sections(i).Data(bMajorNo)
         Next i
         bMajorNo = bs.ReadInt16
         ReDim FileData.ChecksumData(bMajorNo)
         bMajorNo = bs.ReadInt16
         ReDim FileData.TrailerData(bMajorNo)
         bMajorNo = bs.ReadInt16
         ReDim FileData.ExtraData(bMajorNo)

         ReDim LicenceTextBlock(CInt(fl.Length - fl.Position + 1))
         LicenceTextBlock = bs.ReadBytes(LicenceTextBlock.Length - 1)
      Catch ex As Exception
         sts2 = True
      Finally
         bs.Close()
         fl.Close()
      End Try

      If sts2 = True Then
      ElseIf Record.Format = SWCHK_FILEID_LICENSE_NEW Then
         ReDim LicenceKey(CInt((LicenceTextBlock.Length - 1) / 2 - 1))
         i = 0
         For licCount = UBound(LicenceTextBlock) - 1 To 0 Step -2
            LicenceKey(i) = LicenceTextBlock(licCount)
            i += 1
         Next

         ' split the key
         Try
            licCount = 0
            For i = 0 To UBound(FileData.KeyData)
               FileData.KeyData(i) = LicenceKey(licCount)
               licCount += 1
            Next
            For i = 0 To UBound(FileData.NameData)
               FileData.NameData(i) = LicenceKey(licCount)
               licCount += 1
            Next
            For i = 0 To UBound(FileData.CustomerData)
               FileData.CustomerData(i) = LicenceKey(licCount)
               licCount += 1
            Next
            For i = 0 To UBound(FileData.ExpiryData)
               FileData.ExpiryData(i) = LicenceKey(licCount)
               licCount += 1
            Next
            For i = 0 To UBound(FileData.FlagData)
               FileData.FlagData(i) = LicenceKey(licCount)
               licCount += 1
            Next
            For X = 1 To UBound(FileData.Sections)
               For i = 0 To UBound(FileData.Sections(X).Data)
                  FileData.Sections(X).Data(i) = LicenceKey(licCount)
                  licCount += 1
               Next
            Next
            For i = 0 To UBound(FileData.ChecksumData)
               FileData.ChecksumData(i) = LicenceKey(licCount)
               licCount += 1
            Next
            For i = 0 To UBound(FileData.TrailerData)
               FileData.TrailerData(i) = LicenceKey(licCount)
               licCount += 1
            Next
            For i = 0 To UBound(FileData.ExtraData)
               FileData.ExtraData(i) = LicenceKey(licCount)
               licCount += 1
            Next
         Catch exp As Exception
            sts2 = True
         End Try

         If Not sts2 Then
            Try
               Record.Marker = CShort(Trim(Encoding.Default.GetString(FileData.KeyData)))
               Record.ProductCode = Trim(Encoding.Default.GetString(FileData.NameData))
               Record.CustomerName = Trim(Encoding.Default.GetString(FileData.CustomerData))
               Record.Serial = CInt(Encoding.Default.GetString(FileData.ExpiryData))
               Record.Revision = CShort(Encoding.Default.GetString(FileData.FlagData))
               ReDim Record.KeyValues(UBound(FileData.Sections))
               For i = 1 To UBound(FileData.Sections)
                  Record.KeyValues(i) = CInt(Encoding.Default.GetString(FileData.Sections(i).Data))
               Next
               Record.ExpiryDate = CDate(Encoding.Default.GetString(FileData.ChecksumData))
               Record.EditionCode = CShort(Encoding.Default.GetString(FileData.TrailerData))
               ' The extra field becomes Flags, which Validate copies into LastPropertyVersion for
               ' the edition checks.
               Record.Flags = CShort(Encoding.Default.GetString(FileData.ExtraData))
            Catch exp As Exception
               sts2 = True
            End Try

            If Not sts2 Then
               ' The only acceptance test after decoding is the marker value 300.
               If Record.Marker = SWCHK_FILEID_LICENSENOTHASP_NEW Then
                  IsFileHasInfo = True
               End If
            End If
         End If
      End If

      Return IsFileHasInfo
   End Function

   '------------
   Friend Shared Function SetSession(ByVal SessionId As Long, ByVal ProgramName As String, ByVal MajorVersion As Integer, ByVal MinorVersion As Integer, ByVal Mode As Integer, ByVal IsActive As Boolean, ByVal LicencePath As String) As Boolean
      Dim Res As Boolean = True

      LastPrivateProperty.SessionId = SessionId
      With LastPrivateProperty
         .SessionText = ProgramName & CStr(ab.hp()) & Format(MajorVersion, "") & CStr(ab.hq()) & Format(MinorVersion, CStr(ab.hr()))
      End With
      ' Combines the version into one number, so 3 and 2 give 302. Validate requires the licence
      ' Revision to equal it.
      LastPrivateProperty.SessionCode = MajorVersion * 100 + MinorVersion
      LastPrivateProperty.Mode = Mode
      LastPrivateProperty.IsActive = IsActive
      LastPrivateProperty.Source = LicencePath

      LicenceFileText = LicencePath
      ' A separator from ab is added only when the path does not already end with one, so the
      ' session id never joins the folder name directly.
      If Right(LicenceFileText, 1) <> CStr(ab.hf()) Then
         LicenceFileText = LicenceFileText & CStr(ab.hf())
      End If
      LicenceFileText = LicenceFileText & CStr(SessionId) & CStr(ab.io())

      ' Clears any earlier grants and registrations, so CheckKey finds nothing until Validate
      ' succeeds.
      LastLimitIndex = 0
      ReDim LastProductsArr(LastLimitIndex)
      ReDim ProductDisables(0)

      Return Res
   End Function

   '------------
   Friend Shared Function RegisterKey(ByVal Key As Long, ByVal Owner As String) As Boolean
      Dim Added As Boolean = False
      Dim i As Integer

      For i = 1 To ProductDisables.Length - 1
         If ProductDisables(i).Key = Key Then
            Return Added
         End If
      Next

      ReDim Preserve ProductDisables(ProductDisables.Length)
      ProductDisables(ProductDisables.Length - 1).Key = Key
      ProductDisables(ProductDisables.Length - 1).Owner = Owner
      Added = True

      Return Added
   End Function

   '------------
   Friend Shared Function Validate(Optional ByVal Silent As Boolean = False) As Boolean
      Dim ErrNumber As Short
      Dim IsMatch As Boolean
      Dim IsOpen As Boolean = False
      ErrNumber = 0
      IsOpen = False
      Dim i As Integer

      If Not ReadHaspInfo(Silent, ErrNumber) Then
         If Not Silent Then
            If ErrNumber = 0 Then
               MsgBox(CStr(ab.id()) & LastPrivateProperty.SessionText & CStr(ab.ie()), MsgBoxStyle.Exclamation, LastPrivateProperty.SessionText)
            Else
               MsgBox(CStr(ab.ig()) & CStr(ErrNumber) & CStr(ab.ih()) & LastPrivateProperty.SessionText & CStr(ab.ie()), MsgBoxStyle.Exclamation, LastPrivateProperty.SessionText)
            End If
         End If
      Else
         ' Dir returns an empty string when no such file exists. In that case the base path
         ' without the product code is used.
         If Dir(LicenceFileText & CStr(ab.hq()) & Trim(RecentLicenseInfo.ProductCode), FileAttribute.Normal) <> "" Then
            LicenceFileText = LicenceFileText & CStr(ab.hq()) & Trim(RecentLicenseInfo.ProductCode)
         End If

         If Not IsHaspLicence(LicenceFileText) Then
            If Not Silent Then
               MsgBox(CStr(ab.id()) & LastPrivateProperty.SessionText & CStr(ab.ii()), MsgBoxStyle.Exclamation, LastPrivateProperty.SessionText)
            End If
         Else
            LicenceInfo.EditionCode = CShort(GetSetting(CStr(ab.ij()), LastPrivateProperty.SessionText, CStr(ab.ik()), CStr(ab.il())))

            IsMatch = False
            If Trim(LicenceInfo.ProductCode) = Trim(RecentLicenseInfo.ProductCode) Then
               If Trim(LicenceInfo.CustomerName) = Trim(RecentLicenseInfo.CustomerName) Then
                  ' For example, with SessionId 12345 and version 3.2, both the file serial and
                  ' the dongle serial must be 12345, and the licence Revision must be 302.
                  If LicenceInfo.Serial = RecentLicenseInfo.Serial AndAlso LastPrivateProperty.SessionId = LicenceInfo.Serial AndAlso LastPrivateProperty.SessionId = RecentLicenseInfo.Serial AndAlso LastPrivateProperty.SessionCode = LicenceInfo.Revision Then
                     IsMatch = True
                  End If
               End If
            End If

            If Not IsMatch Then
               If Not Silent Then
                  MsgBox(CStr(ab.id()) & LastPrivateProperty.SessionText & CStr(ab.im()), MsgBoxStyle.Exclamation, LastPrivateProperty.SessionText)
               End If
            Else
               LicenceInfo.EditionCode = CShort(LastPrivateProperty.Mode)
               ' Persists the session Mode as the edition code under the same application and
               ' section names used by GetSetting above.
               SaveSetting(CStr(ab.ij()), LastPrivateProperty.SessionText, CStr(ab.ik()), CStr(LicenceInfo.EditionCode))

               ' The granted keys are copied from slot 1 up to the upper bound of KeyValues. This
               ' sets the range that CheckKey searches.
               LastLimitIndex = UBound(LicenceInfo.KeyValues)
               ReDim LastProductsArr(LastLimitIndex)
               For i = 1 To LastLimitIndex
                  LastProductsArr(i) = LicenceInfo.KeyValues(i)
               Next

               CurrentLicenceText = Trim(LicenceInfo.CustomerName)
               LastModDate = LicenceInfo.ExpiryDate
               LastPropertyVersion = LicenceInfo.Flags
               IsOpen = True
            End If
         End If
      End If

      Return IsOpen
   End Function

   '------------
   Friend Shared Function IsAlwaysValid(Optional ByVal Silent As Boolean = False) As Boolean
      Dim Res As Boolean = True
      Return Res
   End Function

   '------------
   Friend Shared Function CheckKey(ByVal Key As Integer, Optional ByVal ShowMessage As Boolean = False) As Boolean
      Dim Found As Boolean
      Dim i As Integer

      For i = LastLimitIndex To 1 Step -1
         If LastProductsArr(i) = Key Then
            Exit For
         End If
      Next
      Found = i > 0

      ' A message appears only for a missing key when ShowMessage is set. If RegisterKey recorded
      ' an owner for the key, the message names that owner instead of the generic text.
      If ShowMessage And Not Found Then
         Dim Owner As String = ""
         For i = 1 To ProductDisables.Length - 1
            If ProductDisables(i).Key = Key Then
               Owner = ProductDisables(i).Owner
               Exit For
            End If
         Next
         If Owner = "" Then
            MessageBox.Show(CStr(ab.hl()), LastPrivateProperty.SessionText, MessageBoxButtons.OK, MessageBoxIcon.Exclamation)
         Else
            MessageBox.Show(CStr(ab.hm()) & Owner & CStr(ab.hn()), LastPrivateProperty.SessionText, MessageBoxButtons.OK, MessageBoxIcon.Exclamation)
         End If
      End If

      Return Found
   End Function

   ''' <summary>
   ''' Returns the trimmed customer name from the last successful Validate, or Nothing before one.
   ''' </summary>
   Friend Shared Function GetCustomerName() As String
      Dim Name As String = CurrentLicenceText
      Return Name
   End Function

   ''' <summary>
   ''' Returns the licence expiry date from the last successful Validate, or the default Date before
   ''' one.
   ''' </summary>
   Friend Shared Function GetExpiryDate() As Date
      Return LastModDate
   End Function

   ''' <summary>
   ''' True only when the licence Flags value was 2. Version-100 licences always store 0.
   ''' </summary>
   Friend Shared Function IsStandardEdition() As Boolean
      If LastPropertyVersion = 2 Then
         Return True
      End If
      Return False
   End Function

   ''' <summary>
   ''' True only when the licence Flags value was 4.
   ''' </summary>
   Friend Shared Function IsProEdition() As Boolean
      If LastPropertyVersion = 4 Then
         Return True
      End If
      Return False
   End Function

   ''' <summary>
   ''' Holds decoded version-100 fields before they are moved into a LicenseRecord, including the
   ''' format word that must equal 100.
   ''' </summary>
   Friend Structure LicenseHeader
      Friend FormatVersion As Short
      Friend ValidMarker As Short
      Friend ProductCode As String
      Friend CustomerCode As String
      Friend Flags As Integer
      Friend Edition As Short
      Friend KeyValues() As Integer
      Friend ExpiryDate As Date
      Friend Status As Short
   End Structure

   ''' <summary>
   ''' A common result for both file readers and for the dongle. ReadHaspInfo fills only Marker,
   ''' ProductCode, CustomerName and Serial.
   ''' </summary>
   Friend Structure LicenseRecord
      Friend Format As Short
      Friend Marker As Short
      Friend ProductCode As String
      Friend CustomerName As String
      Friend Serial As Integer
      Friend Revision As Short
      Friend KeyValues() As Integer
      Friend ExpiryDate As Date
      Friend EditionCode As Short
      Friend Flags As Integer
   End Structure

   ''' <summary>
   ''' One variable-length byte field. Its size comes from the file's size table.
   ''' </summary>
   Friend Structure LicenseSection
      Friend Data() As Byte
   End Structure

   ''' <summary>
   ''' Byte buffers for the version-100 fields, sized from the header and filled in this order from
   ''' the extracted key.
   ''' </summary>
   Friend Structure LicenseData
      Friend KeyData() As Byte
      Friend NameData() As Byte
      Friend CustomerData() As Byte
      Friend ExpiryData() As Byte
      Friend FlagData() As Byte
      Friend Sections() As LicenseSection
      Friend ChecksumData() As Byte
      Friend TrailerData() As Byte
   End Structure

   ''' <summary>
   ''' The same as LicenseData, plus ExtraData, which is filled last and decodes to Flags.
   ''' </summary>
   Friend Structure LicenseDataAlt
      Friend KeyData() As Byte
      Friend NameData() As Byte
      Friend CustomerData() As Byte
      Friend ExpiryData() As Byte
      Friend FlagData() As Byte
      Friend Sections() As LicenseSection
      Friend ChecksumData() As Byte
      Friend TrailerData() As Byte
      Friend ExtraData() As Byte
   End Structure

   ''' <summary>
   ''' Session settings from SetSession. SessionId and SessionCode take part in Validate's match,
   ''' and SessionText captions all messages.
   ''' </summary>
   Friend Structure SessionState
      Friend SessionId As Long
      Friend SessionText As String
      Friend SessionCode As Integer
      Friend Mode As Integer
      Friend IsActive As Boolean
      Friend Source As String
   End Structure

   ''' <summary>
   ''' An entry created by RegisterKey, so CheckKey can name who owns a key that is not granted.
   ''' </summary>
   Friend Structure KeyEntry
      Friend Key As Long
      Friend Owner As String
   End Structure
End Class
