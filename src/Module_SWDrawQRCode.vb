' Gathers QR code data from an open SOLIDWORKS drawing. GetDrawModelName walks the views on the
' drawing's current sheet and fills three parallel arrays: model names, configuration names and
' referenced documents, with one slot per distinct model and configuration pair. QRCodeSettings
' reads the property names to look up from a UTF-8 settings file. GetPropName_Value takes those
' names and one index into the parallel arrays, and reads each property's resolved value from
' either the drawing or the referenced model. The arrays must come from GetDrawModelName first, so
' that one index points at matching entries in all three.
Imports SolidWorks.Interop.sldworks
Imports SolidWorks.Interop.swconst
Module Module_SWDrawQRCode

    ''' <summary>
    ''' Caption for the message boxes this module shows.
    ''' </summary>
    Public Const ToolTitle As String = "図面QRコード作成"

    ''' <summary>
    ''' The settings file sits beside the running assembly, wherever it is installed.
    ''' </summary>
    Public PropSettingPath As String = IO.Path.GetDirectoryName(System.Reflection.Assembly.GetExecutingAssembly.Location) & "\SWDrawQRCodeSetting.ini"
    ''' <summary>
    ''' Public module state; none of the functions in this module read or write these three fields.
    ''' </summary>
    Public G_ModelDocs_3D() As ModelDoc2
    Public G_ConfigNames() As String
    Public ClickNum As Integer

    ''' <summary>
    ''' Returns the custom property names for ConfigName and fills PropValues with the matching
    ''' values, index for index. The values from GetAll3 are discarded and each one is read again
    ''' with Get6, so the stored text is the evaluated value. If the manager is Nothing, the result
    ''' is Nothing and PropValues stays as it was passed in.
    ''' </summary>
    Public Function GetPropNames(ByVal swModel As ModelDoc2, ByVal ConfigName As String, ByRef PropValues() As String) As String()

        Dim Names As Object = Nothing
        Dim Types() As swCustomInfoType_e = Nothing
        Dim ResVals() As swCustomInfoGetResult_e = Nothing
        Dim Values As Object = Nothing
        Dim ValueOut As String = ""
        Dim WasResolved As Boolean
        Dim LinkToProp As Boolean
        Dim status As Integer
        Dim ResultOut As swCustomInfoGetResult_e
        Dim swCPM As CustomPropertyManager
        Dim swModelExt As ModelDocExtension
        Dim CacheArea As String = ""

        swModelExt = swModel.Extension
        swCPM = swModelExt.CustomPropertyManager(ConfigName)

        If swCPM Is Nothing = False Then
            status = swCPM.GetAll3(Names, Types, PropValues, ResVals, Values)
            If Names Is Nothing = False Then

                ' Cleared so that ReDim Preserve rebuilds the array with exactly Names.Length
                ' entries.
                PropValues = Nothing
                For i = 0 To Names.Length - 1

                    ' The fourth argument receives the resolved value, which is kept; the raw text
                    ' goes into CacheArea and is not used.
                    ResultOut = swCPM.Get6(Names(i), True, CacheArea, ValueOut, WasResolved, LinkToProp)
                    ReDim Preserve PropValues(i)
                    PropValues(i) = ValueOut

                Next i
            End If
        End If

        Return Names

    End Function

    ''' <summary>
    ''' True only if one index holds both ModelName and ConfigName, so the two arrays must be
    ''' parallel. For example, with ModelNames {A, A} and ConfigNames {Default, Alt}, asking for A
    ''' with Alt matches at index 1, while A with Other returns False.
    ''' </summary>
    Private Function SearchConfig(ByVal ConfigName As String, ByVal ConfigNames() As String, ByVal ModelName As String, ByVal ModelNames() As String) As Boolean

        If ModelNames Is Nothing = True Then
            Return False
        Else
            For i = 0 To ModelNames.Length - 1
                If ModelName = ModelNames(i) Then
                    If ConfigNames Is Nothing = True Then
                        Return False
                    End If
                    If ConfigNames(i) = ConfigName Then
                        Return True
                    End If
                End If
            Next i
            Return False
        End If

    End Function

    ''' <summary>
    ''' swModel must be a drawing, because it is cast to DrawingDoc. All three arrays grow from
    ''' index 0, so anything the caller passed in is overwritten and cut to the new length. For
    ''' example, views showing A/Default, A/Default, A/Alt and B/Default yield ModelNames {A, A, B}
    ''' and ConfigNames {Default, Alt, Default}. Returns Nothing if the sheet has no views.
    ''' </summary>
    Public Function GetDrawModelName(ByVal swModel As ModelDoc2, ByRef ConfigNames() As String, ByRef oModelDocs() As ModelDoc2) As String()

        Dim ConfigName As String
        Dim ModelNames() As String = Nothing
        Dim idx As Integer = -1
        Dim i As Integer
        Dim FlagIsExist As Boolean
        Dim ModelNameIdx As Integer
        Dim ModelName As String
        Dim oModelDoc As ModelDoc2
        Dim vSheet As Sheet
        Dim swDrawDoc As DrawingDoc
        Dim vViews As Object
        Dim vView As View


        If swModel Is Nothing = True Then
            Return Nothing
        End If

        swDrawDoc = swModel
        vSheet = swDrawDoc.GetCurrentSheet()
        vViews = vSheet.GetViews

        If vViews Is Nothing = False Then

            For viewIdx = 0 To vViews.Length - 1


                vView = vViews(viewIdx)
                ModelName = vView.GetReferencedModelName

                ConfigName = vView.ReferencedConfiguration
                ' May be Nothing; GetPropName_Value treats that slot as a detached drawing.
                oModelDoc = vView.ReferencedDocument

                If ModelNames Is Nothing = False Then

                    ' IndexOf finds only the first slot with this model name; SearchConfig then
                    ' checks every slot for the configuration.
                    ModelNameIdx = Array.IndexOf(ModelNames, ModelName)

                    If ModelNameIdx < 0 Then
                        idx = idx + 1
                        ReDim Preserve ModelNames(idx)
                        ModelNames(idx) = ModelName
                        ReDim Preserve ConfigNames(idx)
                        ConfigNames(idx) = ConfigName
                        ReDim Preserve oModelDocs(idx)
                        oModelDocs(idx) = oModelDoc
                    Else
                        ' This model and configuration pair is already recorded, so a repeated
                        ' view adds nothing.
                        If SearchConfig(ConfigName, ConfigNames, ModelName, ModelNames) = True Then
                            Continue For
                        Else
                            FlagIsExist = True
                            i = ModelNameIdx + 1
                            ' Both branches append the same entry and leave on the first pass, so
                            ' a new configuration of a known model is always added at the end.
                            Do While FlagIsExist
                                If i >= ConfigNames.Length Then
                                    idx = idx + 1
                                    ReDim Preserve ModelNames(idx)
                                    ModelNames(idx) = ModelName
                                    ReDim Preserve ConfigNames(idx)
                                    ConfigNames(idx) = ConfigName
                                    ReDim Preserve oModelDocs(idx)
                                    oModelDocs(idx) = oModelDoc
                                    Exit Do
                                End If
                                idx = idx + 1
                                ReDim Preserve ModelNames(idx)
                                ModelNames(idx) = ModelName
                                ReDim Preserve ConfigNames(idx)
                                ConfigNames(idx) = ConfigName
                                ReDim Preserve oModelDocs(idx)
                                oModelDocs(idx) = oModelDoc
                                Exit Do
                            Loop

                        End If
                    End If

                Else
                    idx = idx + 1
                    ReDim Preserve ModelNames(idx)
                    ModelNames(idx) = ModelName
                    ReDim Preserve ConfigNames(idx)
                    ConfigNames(idx) = ConfigName
                    ReDim Preserve oModelDocs(idx)
                    oModelDocs(idx) = oModelDoc
                End If


            Next

        End If

        Return ModelNames

    End Function

    ''' <summary>
    ''' Matches each line's key, the text before "=", case-insensitively against propertyname. Split
    ''' breaks on every "=", so "PropertyName=Part No" yields "Part No", but "PropertyName=a=b"
    ''' keeps only "a". Keys are not trimmed. A missing file returns an empty setting with ErrFlag
    ''' False. A file that cannot be opened returns Nothing with ErrFlag True. Errors raised while
    ''' reading propagate after the reader is closed.
    ''' </summary>
    Public Function QRCodeSettings(ByVal ReadFilePath As String, ByRef ErrFlag As Boolean) As PropNameSettingClass

        Dim Setting As New PropNameSettingClass
        Dim PropNames() As String = Nothing
        Dim s_num As Integer = -1
        Dim objReader As IO.StreamReader
        Dim lineStr As String
        Dim lines() As String
        Dim key As String
        Dim ex As Exception

        ErrFlag = False

        If IO.File.Exists(ReadFilePath) = True Then

            Try
                objReader = New IO.StreamReader(ReadFilePath, System.Text.Encoding.UTF8)
            Catch ex
                QRCodeSettings = Nothing
                ErrFlag = True
                Exit Function
            End Try

            lineStr = ""

            Try
                Do While lineStr IsNot Nothing

                    lineStr = objReader.ReadLine()
                    If lineStr Is Nothing = True Then
                        Exit Do
                    End If
                    lines = Split(lineStr, "=")
                    key = lines(0).ToLower
                    If key = "propertyname" Then
                        ' Entries with no "=" or an empty value are skipped. Duplicates are kept, in file
                        ' order.
                        If lines.Length > 1 AndAlso lines(1) <> "" Then
                            s_num = s_num + 1
                            ReDim Preserve PropNames(s_num)
                            PropNames(s_num) = lines(1)
                        End If
                    End If

                Loop
            Finally
                objReader.Close()
            End Try

            Setting.PropNames = PropNames

        Else


            Setting = New PropNameSettingClass

        End If

        QRCodeSettings = Setting

    End Function

    ''' <summary>
    ''' Returns name and value pairs for slot ModelIdx, in settings order. A Nothing document in
    ''' that slot shows a message, sets IsDetachDraw and returns Nothing. Any other missing input
    ''' also returns Nothing. ModelIdx must lie within the arrays.
    ''' </summary>
    Public Function GetPropName_Value(ByVal Setting As SettingDataClass, ByVal PropNameSetting As PropNameSettingClass, _
                            ByVal swApp As SldWorks, ByVal swModel As ModelDoc2, _
                            ByRef ModelNames() As String, _
                            ByRef ConfigNames() As String, _
                            ByRef ModelDocs_3D() As ModelDoc2, _
                            ByVal ModelIdx As Integer, _
                            ByRef IsDetachDraw As Boolean) As PropNameValClass()

        Dim swModelExt As ModelDocExtension = Nothing
        Dim GetValResult As Integer
        Dim PropNameVal As PropNameValClass
        Dim ValOut As String = ""
        Dim CacheOut As String = ""
        Dim WasReslvdOut As Boolean
        Dim LinkOut As Boolean
        Dim ModelName As String
        Dim Config As String
        Dim swModel_3D As ModelDoc2
        Dim swCPM As CustomPropertyManager
        Dim PropNamesVals() As PropNameValClass = Nothing

        IsDetachDraw = False

        If ModelNames Is Nothing = False Then
            ModelName = ModelNames(ModelIdx)
            swModel_3D = ModelDocs_3D(ModelIdx)
            If swModel_3D Is Nothing = True Then
                MessageBox.Show("デタッチドローイングでは実行できません。", ToolTitle)
                IsDetachDraw = True
                Return Nothing
            End If

            swModelExt = swModel_3D.Extension

        Else
            Return Nothing
        End If

        If Setting Is Nothing = True Then
            Return Nothing
        End If

        ' With PropertySource 0, the drawing's own file-level properties are read. Otherwise the
        ' referenced model is read, at file level when PropertyType is 0, or else in the slot's
        ' configuration.
        If Setting.PropertySource = 0 Then
            swModelExt = swModel.Extension
            Config = ""
        Else
            If ModelDocs_3D Is Nothing = True Then
                Return Nothing
            End If
            swModelExt = ModelDocs_3D(ModelIdx).Extension
            If Setting.PropertyType = 0 Then
                Config = ""
            Else
                If ConfigNames Is Nothing = False Then
                    Config = ConfigNames(ModelIdx)
                Else
                    Return Nothing
                End If
            End If
        End If

        If PropNameSetting Is Nothing = True Then
            Return Nothing
        End If

        ' An empty configuration name selects the document's file-level custom properties.
        swCPM = swModelExt.CustomPropertyManager(Config)
        If PropNameSetting.PropNames Is Nothing = False Then
            For i = 0 To PropNameSetting.PropNames.Length - 1
                ' The resolved output of Get6 is kept, as in GetPropNames; the result array holds
                ' one entry per configured name.
                GetValResult = swCPM.Get6(PropNameSetting.PropNames(i), True, CacheOut, ValOut, WasReslvdOut, LinkOut)
                PropNameVal = New PropNameValClass
                PropNameVal.Name = PropNameSetting.PropNames(i)
                PropNameVal.Value = ValOut
                ReDim Preserve PropNamesVals(i)
                PropNamesVals(i) = PropNameVal
            Next i
        End If

        Return PropNamesVals

    End Function

    ''' <summary>
    ''' Decides by file extension only, ignoring case: "Bracket.SLDPRT" gives swDocPART, and
    ''' anything that is not a part or an assembly, drawings included, gives swDocNONE.
    ''' </summary>
    Public Function GetSWDocumentType(ByVal ModelName As String) As swDocumentTypes_e

        Dim ext As String

        ext = IO.Path.GetExtension(ModelName).ToLower
        Select Case ext
            Case ".sldprt"
                Return swDocumentTypes_e.swDocPART
            Case ".sldasm"
                Return swDocumentTypes_e.swDocASSEMBLY
            Case Else
                Return swDocumentTypes_e.swDocNONE
        End Select

    End Function

    ''' <summary>
    ''' Only PlatformNotSupportedException is caught; any other failure while reading or writing the
    ''' ACL reaches the caller.
    ''' </summary>
    Public Sub SetACL(ByVal FilePath As String)

        Dim File1 As System.IO.FileInfo

        Dim fs As System.Security.AccessControl.FileSecurity

        Dim rule As System.Security.AccessControl.FileSystemAccessRule

        'FileInfoオブジェクトを作成
        File1 = New System.IO.FileInfo(FilePath)

        'ACLを取得　ACLの無いプラットフォームではそのまま
        Try
            fs = File1.GetAccessControl()
        Catch ex As PlatformNotSupportedException
            Exit Sub
        End Try

        'FileSystemAccessRuleオブジェクトを作成
        'すべてのユーザーにフルコントロールの権限を与える
        rule = New System.Security.AccessControl.FileSystemAccessRule( _
            "Everyone", _
            System.Security.AccessControl.FileSystemRights.FullControl, _
            System.Security.AccessControl.AccessControlType.Allow)

        'ルールを追加
        fs.AddAccessRule(rule)

        '変更を適用
        File1.SetAccessControl(fs)

    End Sub


End Module
