Imports System.Runtime.InteropServices

' The table that Offline.vb calls as él. It lies in the root namespace (OBRIVIA), beside its caller.

    <StructLayout(LayoutKind.Auto, CharSet:=CharSet.Auto)>
    Friend Class él

        ''' <summary>
        ''' Holds the whole table as one byte array. The shared constructor converts it in place
        ''' into UTF-8 bytes, and each accessor then reads its own slice by offset and length. The
        ''' slices lie end to end, so each offset is the previous offset plus the previous length:
        ''' eAppName takes 7 bytes from offset 6, so eUserName starts at 13.
        ''' </summary>
        Friend Shared EncodedData As Byte()
        ''' <summary>
        ''' The cache has one slot per accessor, and slot i belongs to the accessor that passes
        ''' index i. A slot that is still Nothing has not been read yet; once filled, it is returned
        ''' without decoding again.
        ''' </summary>
        Friend Shared DecodedStrings As String()

        ''' <summary>
        ''' Reads length bytes starting at offset as UTF-8, stores the text in slot index, and
        ''' returns it. Offset and length count bytes, not characters, so a character that takes
        ''' several bytes uses that many positions. A slice that runs past the table makes GetString
        ''' throw ArgumentOutOfRangeException.
        ''' </summary>
        Private Shared Function Decode(index As Integer, offset As Integer, length As Integer) As String
            ' This depends on the shared constructor having already restored EncodedData, which
            ' the runtime guarantees before any shared member of the class is used.
            Dim text As String = System.Text.Encoding.UTF8.GetString(EncodedData, offset, length)
            ' The slot is filled before the text is returned, so every later call finds it in the
            ' cache. An index above 123 fails here with IndexOutOfRangeException, after the bytes
            ' have been decoded.
            DecodedStrings(index) = text
            Return text
        End Function

        Public Shared Function Vacío() As String
            ' The two-argument If returns its first operand when that is not Nothing and evaluates
            ' the second only otherwise, so Decode runs at most once per slot. This slice is zero
            ' bytes long; its result is still not Nothing, so the cache holds after the first
            ' call.
            Return If(DecodedStrings(0), Decode(0, 0, 0))
        End Function

        Public Shared Function eSyncId() As String
            ' This slice begins at offset 0, the same as the one above, because that slice is zero
            ' bytes long and takes up no positions.
            Return If(DecodedStrings(1), Decode(1, 0, 6))
        End Function

        Public Shared Function eAppName() As String
            Return If(DecodedStrings(2), Decode(2, 6, 7))
        End Function

        Public Shared Function eUserName() As String
            Return If(DecodedStrings(3), Decode(3, 13, 8))
        End Function

        Public Shared Function eSyncType() As String
            Return If(DecodedStrings(4), Decode(4, 21, 8))
        End Function

        Public Shared Function eSysOfflineReceiveInit() As String
            ' It takes 21 bytes, positions 29 through 49, and the next slice starts at 50.
            Return If(DecodedStrings(5), Decode(5, 29, 21))
        End Function

        Public Shared Function eTable() As String
            Return If(DecodedStrings(6), Decode(6, 50, 9))
        End Function

        Public Shared Function ePageNumber() As String
            Return If(DecodedStrings(7), Decode(7, 59, 10))
        End Function

        Public Shared Function eJsonValue() As String
            Return If(DecodedStrings(8), Decode(8, 69, 9))
        End Function

        Public Shared Function eSysOfflineReceiveTable() As String
            Return If(DecodedStrings(9), Decode(9, 78, 22))
        End Function

        Public Shared Function eUserId() As String
            Return If(DecodedStrings(10), Decode(10, 100, 6))
        End Function

        Public Shared Function eSysApConfig() As String
            Return If(DecodedStrings(11), Decode(11, 106, 19))
        End Function

        Public Shared Function eCommandTimeout() As String
            ' At 106 bytes, positions 125 through 230, this is one of the longest slices. A long
            ' slice is decoded just as a short one is, in a single GetString call.
            Return If(DecodedStrings(12), Decode(12, 125, 106))
        End Function

        Public Shared Function eTableFormOrder() As String
            Return If(DecodedStrings(13), Decode(13, 231, 9))
        End Function

        Public Shared Function eTitle() As String
            Return If(DecodedStrings(14), Decode(14, 240, 5))
        End Function

        Public Shared Function eForm() As String
            Return If(DecodedStrings(15), Decode(15, 245, 4))
        End Function

        Public Shared Function eTableMobileConfig() As String
            Return If(DecodedStrings(16), Decode(16, 249, 12))
        End Function

        Public Shared Function eFallBackLogo() As String
            Return If(DecodedStrings(17), Decode(17, 261, 12))
        End Function

        Public Shared Function eTableProperties() As String
            Return If(DecodedStrings(18), Decode(18, 273, 10))
        End Function

        Public Shared Function S() As String
            Return If(DecodedStrings(19), Decode(19, 283, 5))
        End Function

        Public Shared Function I() As String
            Return If(DecodedStrings(20), Decode(20, 288, 4))
        End Function

        Public Shared Function eField() As String
            Return If(DecodedStrings(21), Decode(21, 292, 5))
        End Function

        Public Shared Function eFieldValue() As String
            Return If(DecodedStrings(22), Decode(22, 297, 10))
        End Function

        Public Shared Function eEntity() As String
            Return If(DecodedStrings(23), Decode(23, 307, 6))
        End Function

        Public Shared Function eEntityName() As String
            Return If(DecodedStrings(24), Decode(24, 313, 10))
        End Function

        Public Shared Function eTableCustomFieldValues() As String
            Return If(DecodedStrings(25), Decode(25, 323, 17))
        End Function

        Public Shared Function eIsfxCallBack() As String
            Return If(DecodedStrings(26), Decode(26, 340, 12))
        End Function

        Public Shared Function eJSFunction() As String
            Return If(DecodedStrings(27), Decode(27, 352, 10))
        End Function

        Public Shared Function eJSFileName() As String
            Return If(DecodedStrings(28), Decode(28, 362, 10))
        End Function

        Public Shared Function eTableCustomFieldText() As String
            Return If(DecodedStrings(29), Decode(29, 372, 15))
        End Function

        Public Shared Function eIsFileText() As String
            Return If(DecodedStrings(30), Decode(30, 387, 10))
        End Function

        Public Shared Function eTextContent() As String
            Return If(DecodedStrings(31), Decode(31, 397, 11))
        End Function

        Public Shared Function eFileName() As String
            Return If(DecodedStrings(32), Decode(32, 408, 8))
        End Function

        Public Shared Function eTableMobileImageConfig() As String
            Return If(DecodedStrings(33), Decode(33, 416, 17))
        End Function

        Public Shared Function GFLX_Mob_ImagesConfig() As String
            Return If(DecodedStrings(34), Decode(34, 433, 11))
        End Function

        Public Shared Function Sync() As String
            ' This is a one-byte slice. GetString turns a single byte into one character only if
            ' that byte is a complete UTF-8 character.
            Return If(DecodedStrings(35), Decode(35, 444, 1))
        End Function

        Public Shared Function CondAll() As String
            Return If(DecodedStrings(36), Decode(36, 445, 3))
        End Function

        Public Shared Function eTableSendPush() As String
            Return If(DecodedStrings(37), Decode(37, 448, 9))
        End Function

        Public Shared Function eToString() As String
            Return If(DecodedStrings(38), Decode(38, 457, 6))
        End Function

        Public Shared Function eTableForms() As String
            Return If(DecodedStrings(39), Decode(39, 463, 5))
        End Function

        Public Shared Function eResourceName() As String
            Return If(DecodedStrings(40), Decode(40, 468, 12))
        End Function

        Public Shared Function eTableGlobalCall() As String
            Return If(DecodedStrings(41), Decode(41, 480, 10))
        End Function

        Public Shared Function eTableAllowedApps() As String
            Return If(DecodedStrings(42), Decode(42, 490, 11))
        End Function

        Public Shared Function eValue() As String
            Return If(DecodedStrings(43), Decode(43, 501, 5))
        End Function

        Public Shared Function GFLX_Mobile_Roles() As String
            Return If(DecodedStrings(44), Decode(44, 506, 10))
        End Function

        Public Shared Function eEntityProcessHasFail() As String
            Return If(DecodedStrings(45), Decode(45, 516, 36))
        End Function

        Public Shared Function Data_DataDefinition() As String
            Return If(DecodedStrings(46), Decode(46, 552, 13))
        End Function

        Public Shared Function eObjectWhereNameGreen() As String
            Return If(DecodedStrings(47), Decode(47, 565, 15))
        End Function

        Public Shared Function eFullName() As String
            Return If(DecodedStrings(48), Decode(48, 580, 8))
        End Function

        Public Shared Function eERRORCanTFindransactionSource() As String
            Return If(DecodedStrings(49), Decode(49, 588, 39))
        End Function

        Public Shared Function eTableName() As String
            Return If(DecodedStrings(50), Decode(50, 627, 20))
        End Function

        Public Shared Function CondFull_MOBInjection() As String
            Return If(DecodedStrings(51), Decode(51, 647, 21))
        End Function

        Public Shared Function CondNINJ() As String
            Return If(DecodedStrings(52), Decode(52, 668, 17))
        End Function

        Public Shared Function CondNMOD() As String
            Return If(DecodedStrings(53), Decode(53, 685, 17))
        End Function

        Public Shared Function CondNDEL() As String
            Return If(DecodedStrings(54), Decode(54, 702, 17))
        End Function

        Public Shared Function eInsertInto() As String
            ' Several short slices follow one another here: 2 bytes from 719, 2 from 721, 3 from
            ' 723, 1 from 726 and 2 from 727. Together they end at 729, where eValueU starts.
            Return If(DecodedStrings(55), Decode(55, 719, 2))
        End Function

        Public Shared Function TermIn() As String
            Return If(DecodedStrings(56), Decode(56, 721, 2))
        End Function

        Public Shared Function eInsertIntoNext() As String
            Return If(DecodedStrings(57), Decode(57, 723, 3))
        End Function

        Public Shared Function eAddQuery() As String
            Return If(DecodedStrings(58), Decode(58, 726, 1))
        End Function

        Public Shared Function eEndQuery() As String
            Return If(DecodedStrings(59), Decode(59, 727, 2))
        End Function

        Public Shared Function eValueU() As String
            Return If(DecodedStrings(60), Decode(60, 729, 11))
        End Function

        Public Shared Function eValueD() As String
            Return If(DecodedStrings(61), Decode(61, 740, 11))
        End Function

        Public Shared Function eIsSyncError() As String
            Return If(DecodedStrings(62), Decode(62, 751, 11))
        End Function

        Public Shared Function eLastSendError() As String
            Return If(DecodedStrings(63), Decode(63, 762, 13))
        End Function

        Public Shared Function eIsOBJDocsEnable() As String
            ' A 72-byte slice, positions 775 through 846.
            Return If(DecodedStrings(64), Decode(64, 775, 72))
        End Function

        Public Shared Function ADMIN_Docs() As String
            Return If(DecodedStrings(65), Decode(65, 847, 14))
        End Function

        Public Shared Function CondSinTabla() As String
            Return If(DecodedStrings(66), Decode(66, 861, 7))
        End Function

        Public Shared Function eDocB64() As String
            Return If(DecodedStrings(67), Decode(67, 868, 6))
        End Function

        Public Shared Function eFileRelPath() As String
            Return If(DecodedStrings(68), Decode(68, 874, 11))
        End Function

        Public Shared Function SQLDleteDocTable() As String
            Return If(DecodedStrings(69), Decode(69, 885, 26))
        End Function

        Public Shared Function eIsOBJDocsUpdateEnable() As String
            ' At 115 bytes, positions 911 through 1025, this is the longest slice in the table.
            Return If(DecodedStrings(70), Decode(70, 911, 115))
        End Function

        Public Shared Function eEntityTypeOBRIVIADoc() As String
            Return If(DecodedStrings(71), Decode(71, 1026, 15))
        End Function

        Public Shared Function eQueryByEntGUID() As String
            Return If(DecodedStrings(72), Decode(72, 1041, 67))
        End Function

        Public Shared Function eURLBase64Regex() As String
            Return If(DecodedStrings(73), Decode(73, 1108, 12))
        End Function

        Public Shared Function GFLX_Doc_Inserts() As String
            Return If(DecodedStrings(74), Decode(74, 1120, 24))
        End Function

        Public Shared Function eDocSource() As String
            Return If(DecodedStrings(75), Decode(75, 1144, 6))
        End Function

        Public Shared Function eIsOBJImageEnable() As String
            ' 85 bytes from offset 1150. Each accessor decodes only its own slot, so calling this
            ' one does not decode the slices around it.
            Return If(DecodedStrings(76), Decode(76, 1150, 85))
        End Function

        Public Shared Function ADMIN_Recognition_Images_Upl() As String
            Return If(DecodedStrings(77), Decode(77, 1235, 27))
        End Function

        Public Shared Function CondSinTablaIm() As String
            Return If(DecodedStrings(78), Decode(78, 1262, 7))
        End Function

        Public Shared Function SQLDleteDocTableIm() As String
            Return If(DecodedStrings(79), Decode(79, 1269, 39))
        End Function

        Public Shared Function eIsOBJImageUpdateEnable() As String
            ' 112 bytes, positions 1308 through 1419. The next slice begins at 1420.
            Return If(DecodedStrings(80), Decode(80, 1308, 112))
        End Function

        Public Shared Function eEntityTypeOBRIVIAImage() As String
            Return If(DecodedStrings(81), Decode(81, 1420, 12))
        End Function

        Public Shared Function eEntGuid() As String
            Return If(DecodedStrings(82), Decode(82, 1432, 67))
        End Function

        Public Shared Function ExceptionSyncDocError() As String
            Return If(DecodedStrings(83), Decode(83, 1499, 39))
        End Function

        Public Shared Function eIsSynchronized() As String
            Return If(DecodedStrings(84), Decode(84, 1538, 14))
        End Function

        Public Shared Function eSyncDate() As String
            Return If(DecodedStrings(85), Decode(85, 1552, 8))
        End Function

        Public Shared Function Data_GetFechaSyncWeb() As String
            Return If(DecodedStrings(86), Decode(86, 1560, 12))
        End Function

        Public Shared Function Data_GetAppFullSchema() As String
            Return If(DecodedStrings(87), Decode(87, 1572, 19))
        End Function

        Public Shared Function eTableObjects() As String
            Return If(DecodedStrings(88), Decode(88, 1591, 7))
        End Function

        Public Shared Function eObjectType() As String
            Return If(DecodedStrings(89), Decode(89, 1598, 10))
        End Function

        Public Shared Function eTableDataViews() As String
            Return If(DecodedStrings(90), Decode(90, 1608, 9))
        End Function

        Public Shared Function NoDataViewSetting() As String
            Return If(DecodedStrings(91), Decode(91, 1617, 30))
        End Function

        Public Shared Function ExcepSameValue() As String
            Return If(DecodedStrings(92), Decode(92, 1647, 41))
        End Function

        Public Shared Function eDataObjectSchema() As String
            Return If(DecodedStrings(93), Decode(93, 1688, 16))
        End Function

        Public Shared Function R_NO_APPGUID() As String
            Return If(DecodedStrings(94), Decode(94, 1704, 30))
        End Function

        Public Shared Function eEntityGUID() As String
            Return If(DecodedStrings(95), Decode(95, 1734, 10))
        End Function

        Public Shared Function eSysId() As String
            Return If(DecodedStrings(96), Decode(96, 1744, 5))
        End Function

        Public Shared Function eOBJType() As String
            Return If(DecodedStrings(97), Decode(97, 1749, 7))
        End Function

        Public Shared Function eActionJsFunction() As String
            Return If(DecodedStrings(98), Decode(98, 1756, 16))
        End Function

        Public Shared Function eDeviceToken() As String
            Return If(DecodedStrings(99), Decode(99, 1772, 11))
        End Function

        Public Shared Function eDevicePlatform() As String
            Return If(DecodedStrings(100), Decode(100, 1783, 14))
        End Function

        Public Shared Function eDeviceID() As String
            Return If(DecodedStrings(101), Decode(101, 1797, 8))
        End Function

        Public Shared Function ePushData() As String
            Return If(DecodedStrings(102), Decode(102, 1805, 8))
        End Function

        Public Shared Function eCausesSync() As String
            Return If(DecodedStrings(103), Decode(103, 1813, 10))
        End Function

        Public Shared Function eSendError() As String
            Return If(DecodedStrings(104), Decode(104, 1823, 9))
        End Function

        Public Shared Function PushServiceNotConfigure() As String
            Return If(DecodedStrings(105), Decode(105, 1832, 34))
        End Function

        Public Shared Function ADMIN_ApplicationResources() As String
            Return If(DecodedStrings(106), Decode(106, 1866, 22))
        End Function

        Public Shared Function Value() As String
            Return If(DecodedStrings(107), Decode(107, 1888, 5))
        End Function

        Public Shared Function eResourceFileName() As String
            Return If(DecodedStrings(108), Decode(108, 1893, 16))
        End Function

        Public Shared Function eRootPathTypeAbsolute() As String
            ' This one-byte slice at 1909 sits between a 16-byte slice ending at 1908 and an
            ' 8-byte slice starting at 1910.
            Return If(DecodedStrings(109), Decode(109, 1909, 1))
        End Function

        Public Shared Function eMimeType() As String
            Return If(DecodedStrings(110), Decode(110, 1910, 8))
        End Function

        Public Shared Function eB64() As String
            Return If(DecodedStrings(111), Decode(111, 1918, 3))
        End Function

        Public Shared Function ePLocations() As String
            Return If(DecodedStrings(112), Decode(112, 1921, 10))
        End Function

        Public Shared Function GD_ins_MobileLocations() As String
            Return If(DecodedStrings(113), Decode(113, 1931, 22))
        End Function

        Public Shared Function eAppNotAllowed() As String
            Return If(DecodedStrings(114), Decode(114, 1953, 22))
        End Function

        Public Shared Function eSQLColumnsToStringS() As String
            Return If(DecodedStrings(115), Decode(115, 1975, 1))
        End Function

        Public Shared Function eJSDefaultPart1() As String
            ' The eight eJSDefaultPart accessors read consecutive slices from 1976 through 2124,
            ' each with its own slot. Each part is decoded and cached on its own, and any joining
            ' is done by the caller.
            Return If(DecodedStrings(116), Decode(116, 1976, 11))
        End Function

        Public Shared Function eJSDefaultPart2() As String
            Return If(DecodedStrings(117), Decode(117, 1987, 21))
        End Function

        Public Shared Function eJSDefaultPart3() As String
            Return If(DecodedStrings(118), Decode(118, 2008, 24))
        End Function

        Public Shared Function eJSDefaultPart4() As String
            Return If(DecodedStrings(119), Decode(119, 2032, 26))
        End Function

        Public Shared Function eJSDefaultPart5() As String
            Return If(DecodedStrings(120), Decode(120, 2058, 18))
        End Function

        Public Shared Function eJSDefaultPart6() As String
            Return If(DecodedStrings(121), Decode(121, 2076, 18))
        End Function

        Public Shared Function eJSDefaultPart7() As String
            Return If(DecodedStrings(122), Decode(122, 2094, 26))
        End Function

        Public Shared Function eJSDefaultPart8() As String
            ' The last slice starts at 2120 and takes 5 bytes, so it ends at position 2125. The
            ' table therefore has to hold at least 2125 bytes, or this call throws.
            Return If(DecodedStrings(123), Decode(123, 2120, 5))
        End Function

        ''' <summary>
        ''' Runs once, before the first use of any shared member, so no accessor ever sees the
        ''' stored form of EncodedData. It sizes the cache and then restores the table in place.
        ''' </summary>
        Shared Sub New()
            ' In Visual Basic, New String(123) sets the upper bound, which gives 124 slots indexed
            ' 0 through 123, one for each accessor. A new accessor needs a higher bound and a
            ' slice placed after 2125.
            DecodedStrings = New String(123) {}
            ' The table is stored in a transformed form. The loop below restores each byte in
            ' place, so the array literal cannot be edited as plain text.
            EncodedData = New Byte() {249, 210, 198, 202, 231, 203, 237, 221, 210, 237, 193, 204, 195, 242, 215, 192, 200, 245, 217, 212, 219, 236, 197, 211, _
                209, 231, 201, 193, 211, 196, 205, 198, 197, 237, 238, 229, 231, 225, 233, 223, 231, 224, 229, 232, 240, 226, 205, 235, _
                243, 239, 204, 248, 252, 243, 249, 211, 243, 254, 245, 193, 247, 240, 241, 219, 159, 134, 138, 140, 156, 165, 159, 130, _
                140, 181, 129, 141, 147, 130, 151, 156, 137, 180, 158, 159, 146, 150, 146, 152, 160, 150, 147, 148, 159, 129, 145, 161, _
                171, 169, 164, 172, 155, 188, 169, 191, 139, 167, 179, 184, 181, 136, 162, 163, 182, 178, 182, 188, 159, 175, 172, 158, _
                189, 189, 182, 184, 177, 145, 187, 167, 71, 100, 90, 77, 75, 93, 0, 96, 77, 65, 73, 77, 67, 100, 75, 75, _
                92, 82, 95, 21, 110, 77, 83, 77, 87, 65, 68, 88, 83, 68, 24, 118, 127, 120, 124, 102, 99, 73, 101, 104, _
                110, 103, 86, 96, 106, 114, 97, 118, 54, 88, 109, 106, 106, 112, 113, 91, 123, 118, 124, 117, 66, 114, 108, 97, _
                70, 59, 29, 26, 6, 46, 28, 29, 43, 7, 76, 39, 9, 21, 9, 22, 86, 60, 20, 22, 28, 30, 16, 62, _
                19, 31, 28, 93, 55, 27, 24, 26, 61, 46, 44, 8, 62, 63, 63, 11, 45, 49, 45, 14, 52, 35, 33, 55, _
                14, 50, 44, 53, 59, 25, 51, 47, 63, 30, 63, 51, 63, 59, 49, 22, 197, 197, 206, 192, 201, 233, 205, 193, _
                206, 225, 193, 194, 205, 235, 203, 194, 213, 235, 202, 214, 206, 218, 206, 201, 219, 214, 195, 253, 215, 213, 209, 217, _
                222, 238, 240, 253, 200, 230, 233, 225, 230, 197, 233, 228, 234, 227, 210, 228, 246, 238, 253, 220, 240, 235, 245, 233, _
                235, 214, 254, 229, 255, 227, 237, 219, 139, 134, 141, 170, 155, 156, 152, 130, 143, 165, 137, 132, 138, 131, 178, 132, _
                150, 142, 157, 138, 183, 140, 186, 133, 177, 146, 156, 157, 180, 150, 151, 158, 128, 152, 142, 188, 160, 172, 184, 164, _
                173, 173, 138, 146, 128, 174, 168, 160, 148, 186, 181, 188, 157, 170, 175, 169, 189, 190, 150, 184, 179, 187, 176, 129, _
                79, 83, 92, 96, 93, 105, 69, 65, 71, 119, 69, 89, 82, 115, 65, 93, 78, 120, 87, 87, 74, 90, 82, 73, _
                116, 90, 92, 84, 120, 86, 89, 80, 71, 100, 106, 96, 98, 106, 69, 96, 99, 100, 101, 66, 105, 105, 98, 108, _
                125, 90, 104, 105, 80, 126, 113, 120, 50, 46, 48, 54, 49, 86, 120, 121, 58, 30, 27, 1, 47, 31, 28, 36, _
                6, 48, 5, 15, 2, 51, 11, 35, 21, 9, 21, 10, 44, 26, 15, 18, 7, 1, 19, 20, 56, 22, 25, 16, _
                13, 39, 39, 43, 47, 35, 15, 44, 46, 47, 1, 45, 42, 40, 51, 32, 62, 26, 40, 41, 45, 9, 61, 49, _
                39, 54, 5, 34, 51, 37, 29, 49, 138, 150, 136, 142, 250, 199, 201, 141, 209, 218, 206, 194, 206, 213, 203, 203, _
                211, 193, 217, 205, 215, 208, 210, 157, 201, 131, 205, 145, 222, 214, 199, 149, 236, 234, 225, 229, 235, 235, 182, 173, _
                241, 250, 243, 206, 224, 225, 232, 236, 244, 254, 217, 233, 238, 222, 236, 237, 220, 242, 253, 244, 182, 170, 180, 178, _
                145, 219, 149, 206, 168, 154, 128, 129, 172, 130, 141, 132, 168, 136, 196, 129, 155, 143, 153, 217, 154, 154, 154, 148, _
                156, 154, 132, 152, 153, 153, 212, 133, 184, 164, 171, 172, 189, 188, 236, 171, 173, 177, 224, 181, 174, 162, 228, 164, _
                170, 171, 248, 170, 167, 172, 147, 187, 180, 191, 185, 191, 179, 132, 173, 187, 73, 127, 73, 75, 66, 74, 95, 121, _
                67, 65, 76, 68, 104, 70, 73, 64, 22, 27, 104, 88, 89, 90, 114, 72, 95, 81, 85, 67, 121, 71, 81, 71, _
                107, 127, 97, 102, 96, 47, 49, 45, 37, 74, 78, 75, 33, 72, 116, 96, 104, 122, 108, 112, 113, 113, 60, 32, _
                50, 52, 93, 94, 82, 48, 91, 101, 15, 25, 9, 29, 7, 0, 2, 77, 95, 67, 71, 37, 35, 43, 67, 30, _
                88, 89, 66, 36, 82, 93, 80, 32, 15, 38, 0, 21, 23, 3, 17, 35, 43, 39, 61, 44, 10, 42, 32, 40, _
                54, 38, 22, 32, 42, 50, 33, 12, 41, 8, 33, 55, 61, 26, 46, 47, 61, 33, 28, 48, 37, 35, 7, 48, _
                196, 207, 237, 219, 220, 192, 222, 254, 231, 239, 229, 226, 242, 135, 235, 199, 208, 222, 219, 205, 240, 222, 209, 216, _
                146, 245, 226, 254, 251, 151, 247, 218, 228, 237, 225, 238, 193, 237, 230, 232, 225, 247, 243, 161, 209, 207, 193, 215, _
                223, 187, 215, 251, 244, 250, 255, 233, 220, 242, 253, 244, 182, 170, 180, 178, 153, 146, 155, 166, 136, 137, 128, 132, _
                140, 134, 164, 142, 133, 148, 195, 150, 131, 136, 183, 159, 152, 147, 149, 147, 151, 183, 159, 146, 133, 167, 145, 155, _
                174, 162, 166, 174, 138, 160, 175, 143, 244, 247, 134, 168, 170, 162, 150, 160, 182, 139, 185, 173, 182, 155, 153, 145, _
                151, 135, 149, 241, 144, 133, 155, 152, 10, 88, 81, 90, 97, 73, 74, 65, 75, 77, 69, 101, 73, 68, 87, 118, _
                127, 119, 125, 122, 106, 31, 104, 124, 112, 127, 117, 110, 120, 118, 121, 112, 42, 77, 90, 70, 67, 47, 101, 99, _
                100, 108, 114, 108, 103, 115, 109, 106, 116, 68, 107, 122, 118, 122, 113, 124, 60, 71, 81, 83, 90, 82, 71, 53, _
                61, 35, 45, 59, 43, 79, 56, 44, 32, 47, 37, 62, 53, 36, 44, 32, 55, 58, 88, 68, 94, 59, 61, 41, _
                51, 49, 49, 34, 51, 95, 93, 85, 11, 5, 12, 105, 26, 14, 14, 1, 7, 28, 14, 0, 11, 2, 100, 120, _
                122, 124, 23, 59, 52, 58, 63, 41, 22, 60, 51, 36, 59, 50, 58, 33, 217, 140, 231, 203, 196, 202, 207, 217, _
                230, 204, 195, 212, 203, 194, 202, 209, 201, 232, 253, 245, 251, 252, 232, 157, 253, 209, 218, 212, 213, 195, 250, 212, _
                231, 238, 168, 207, 220, 192, 193, 173, 193, 236, 238, 231, 239, 224, 203, 231, 240, 254, 251, 237, 237, 191, 203, 213, _
                215, 193, 213, 177, 195, 249, 253, 228, 159, 142, 161, 141, 139, 129, 152, 132, 132, 138, 133, 147, 198, 218, 196, 194, _
                129, 203, 133, 222, 160, 155, 157, 137, 147, 201, 171, 175, 218, 170, 222, 217, 171, 187, 184, 165, 167, 172, 173, 185, _
                171, 172, 174, 238, 169, 164, 176, 160, 174, 246, 171, 173, 172, 186, 189, 176, 191, 188, 178, 184, 186, 178, 135, 144, _
                102, 110, 107, 125, 14, 96, 78, 71, 71, 64, 84, 111, 71, 74, 65, 5, 124, 105, 119, 116, 30, 124, 83, 83, _
                84, 90, 87, 126, 84, 93, 81, 86, 126, 120, 40, 94, 70, 74, 94, 72, 34, 76, 98, 107, 99, 100, 112, 75, _
                123, 118, 125, 57, 35, 63, 59, 110, 107, 96, 95, 119, 112, 123, 125, 123, 15, 57, 13, 10, 1, 8, 2, 4, _
                22, 10, 15, 15, 47, 10, 5, 2, 31, 8, 95, 10, 7, 12, 51, 27, 20, 31, 25, 31, 19, 37, 17, 22, _
                37, 44, 38, 32, 58, 38, 35, 35, 11, 46, 33, 38, 35, 52, 20, 32, 52, 63, 49, 55, 57, 27, 25, 17, _
                23, 7, 21, 113, 16, 5, 27, 24, 138, 216, 209, 218, 225, 201, 202, 193, 203, 205, 197, 243, 195, 196, 203, 194, _
                212, 210, 204, 208, 209, 209, 245, 208, 211, 212, 213, 194, 229, 242, 248, 240, 201, 223, 168, 221, 207, 205, 192, 200, _
                221, 205, 193, 204, 195, 167, 194, 215, 213, 214, 184, 240, 240, 249, 243, 239, 255, 242, 228, 248, 249, 249, 203, 230, _
                137, 131, 141, 132, 143, 193, 184, 172, 160, 175, 165, 178, 198, 176, 172, 160, 168, 190, 216, 173, 191, 189, 176, 184, _
                173, 160, 179, 185, 179, 186, 181, 213, 247, 235, 140, 136, 154, 142, 142, 140, 145, 134, 232, 232, 230, 134, 138, 129, _
                250, 143, 153, 155, 146, 154, 131, 147, 147, 158, 149, 241, 235, 247, 243, 154, 72, 65, 77, 74, 90, 102, 65, 76, _
                69, 70, 83, 6, 105, 69, 78, 64, 89, 79, 113, 84, 95, 88, 89, 78, 97, 118, 124, 116, 117, 99, 20, 122, _
                104, 97, 109, 106, 122, 65, 109, 96, 103, 35, 70, 83, 73, 74, 36, 70, 117, 117, 126, 112, 121, 80, 126, 119, _
                119, 112, 100, 98, 54, 64, 92, 80, 56, 46, 72, 60, 0, 6, 29, 24, 7, 42, 4, 4, 8, 19, 13, 3, _
                19, 30, 10, 89, 67, 95, 91, 6, 66, 14, 87, 53, 25, 20, 1, 24, 47, 37, 60, 58, 110, 46, 34, 41, _
                98, 42, 45, 32, 33, 34, 55, 101, 52, 52, 44, 121, 45, 38, 50, 62, 58, 33, 63, 63, 63, 45, 49, 49, _
                144, 139, 225, 218, 253, 214, 194, 206, 202, 209, 207, 207, 207, 221, 193, 193, 233, 194, 214, 218, 250, 222, 200, 216, _
                225, 246, 252, 244, 245, 227, 148, 251, 197, 220, 160, 160, 253, 246, 255, 194, 228, 229, 236, 232, 232, 226, 197, 245, _
                234, 200, 251, 241, 251, 242, 253, 210, 240, 249, 245, 242, 226, 228, 219, 247, 128, 142, 139, 157, 186, 150, 156, 136, _
                166, 130, 148, 128, 176, 142, 129, 146, 137, 181, 151, 217, 141, 154, 136, 137, 155, 157, 151, 130, 214, 145, 155, 135, _
                234, 191, 160, 172, 238, 171, 173, 185, 163, 227, 182, 168, 163, 176, 228, 134, 187, 181, 182, 182, 170, 255, 174, 184, _
                179, 183, 240, 165, 190, 178, 244, 182, 69, 71, 93, 68, 64, 92, 12, 66, 68, 3, 84, 73, 67, 7, 64, 68, _
                78, 90, 24, 79, 87, 90, 75, 29, 118, 82, 68, 80, 121, 85, 94, 80, 105, 127, 91, 106, 102, 106, 97, 108, _
                86, 107, 101, 33, 118, 114, 119, 109, 58, 104, 125, 107, 104, 118, 127, 120, 50, 123, 113, 98, 54, 121, 123, 53, _
                11, 27, 24, 73, 7, 11, 41, 3, 22, 10, 20, 24, 33, 50, 45, 33, 41, 2, 11, 48, 26, 48, 62, 55, _
                38, 10, 0, 20, 55, 20, 0, 28, 37, 37, 2, 58, 8, 58, 34, 46, 54, 42, 47, 47, 2, 34, 50, 44, _
                57, 62, 12, 54, 53, 58, 50, 25, 55, 37, 57, 50, 51, 7, 56, 52, 222, 205, 199, 219, 195, 235, 201, 219, _
                203, 192, 197, 232, 226, 247, 209, 214, 210, 255, 217, 205, 223, 252, 221, 200, 193, 214, 195, 226, 207, 217, 215, 230, _
                239, 229, 236, 204, 252, 253, 227, 255, 214, 235, 229, 161, 246, 242, 247, 237, 186, 232, 253, 235, 232, 246, 255, 248, _
                178, 250, 227, 177, 248, 248, 224, 181, 137, 132, 134, 143, 135, 136, 153, 159, 135, 135, 147, 152, 149, 168, 130, 131, _
                150, 146, 150, 156, 191, 143, 140, 175, 151, 128, 159, 132, 132, 148, 145, 134, 156, 170, 164, 188, 171, 157, 169, 190, _
                173, 182, 178, 162, 163, 129, 173, 169, 191, 149, 185, 180, 187, 237, 145, 180, 191, 182, 132, 168, 166, 178, 150, 227, _
                30, 123, 100, 70, 77, 78, 88, 68, 77, 77, 83, 102, 98, 120, 77, 75, 73, 100, 117, 86, 92, 86, 80, 88, _
                126, 92, 83, 80, 66, 94, 91, 91, 121, 95, 96, 108, 46, 110, 124, 125, 34, 106, 115, 33, 104, 104, 112, 37, _
                123, 119, 116, 118, 105, 122, 120, 48, 116, 102, 126, 114, 98, 126, 123, 123, 74, 13, 16, 65, 13, 27, 20, 68, _
                66, 24, 106, 65, 70, 71, 68, 23, 31, 15, 13, 11, 16, 95, 26, 5, 62, 28, 17, 21, 94, 20, 0, 13, _
                99, 112, 66, 52, 68, 41, 57, 35, 33, 55, 41, 46, 40, 103, 34, 61, 22, 52, 57, 61, 118, 60, 40, 37, _
                123, 115, 43, 91, 118, 119, 116, 117, 201, 223, 208, 135, 194, 192, 205, 201, 138, 132, 135, 136, 157, 173, 132, 133, _
                154, 155, 219, 205, 198, 145, 207, 213, 221, 196, 152, 150, 145, 158, 143, 191, 170, 171, 168, 169, 237, 251, 244, 163, _
                224, 234, 238, 229, 174, 160, 163, 172, 161, 145, 184, 185, 190, 191, 238, 248, 230, 230, 226, 255, 182, 244, 224, 237, _
                196, 157, 137, 133, 155, 138, 196, 202, 197, 202, 219, 235, 155}
            ' Each position is visited exactly once. XOR with the same values undoes itself, so
            ' running the loop a second time would bring back the stored form.
            For index As Integer = 0 To EncodedData.Length - 1
                ' Byte Xor Integer widens to Integer, and for positions of 256 and above the index
                ' sets bits above the low byte. At position 256, for example, the result is at
                ' least 256, and CByte would throw OverflowException. And &HFF keeps only the low
                ' eight bits, so position p acts as p Mod 256 alongside 170.
                EncodedData(index) = CByte((EncodedData(index) Xor index Xor 170) And &HFF)
            Next
        End Sub

    End Class
