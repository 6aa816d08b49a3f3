' Supports an in-place update of an installed program folder: it stops running copies of the
' program, backs up the files about to be replaced, copies a new release over the folder and, if
' that copy throws, copies the backup back. The public path fields and Program_Name are the shared
' state that every stop and copy method reads, so they must be set before those calls.
' fcnCopyBackupFile first mirrors PATH's folder tree into PATH_BACKUP, and fcnCopyNewFile relies
' on that backup for its rollback, so the backup must run before the new copy. The other methods
' build file inventories: three fixed lists of relative file paths, a scan of a folder's files
' down to three folder levels in the same relative form, and per-file rows of version, size and
' timestamps written as SQL-style quoted literals.
Imports System.IO
Imports libwscdnet.CommonUsing

''' <summary>
''' Methods read the public path fields at call time and keep no copy of them, so the fields must
''' stay unchanged from the backup step through a possible rollback for backup and restore to target
''' the same folders.
''' </summary>
Public Class clsVersion

    ''' <summary>
    ''' Root folder of the installed files: fcnGetFolder scans it, fcnCopyBackupFile reads from it,
    ''' and fcnCopyNewFile and its rollback write into it.
    ''' </summary>
    Public PATH As String
    ''' <summary>
    ''' Backup destination: fcnCreateFolderBackup recreates PATH's subfolder tree here, and
    ''' fcnCopyNewFile copies its whole content back into PATH on rollback.
    ''' </summary>
    Public PATH_BACKUP As String
    ''' <summary>
    ''' Source folder of the new release; fcnCopyNewFile copies its entire tree into PATH, not a
    ''' chosen list of files.
    ''' </summary>
    Public PATH_UPDATE As String
    Public VERSION_MAC As String
    ''' <summary>
    ''' Matched by StopProgram through Process.GetProcessesByName, which compares against the
    ''' process name without the .exe extension, so the value must be given in that form.
    ''' </summary>
    Public Program_Name As String
#Region "Copy file"
    ''' <summary>
    ''' Returns the relative paths of subfolders under PATH down to three levels, with each parent
    ''' listed before its children. For example, PATH containing A\B\C gives A, A\B, A\B\C, while a
    ''' fourth level such as A\B\C\D is not listed. Names are gathered in one semicolon-joined
    ''' string and split at the end, which drops the trailing empty piece; with no subfolders the
    ''' result is an empty array. A missing PATH makes GetDirectories throw, and the exception
    ''' reaches the caller.
    ''' </summary>
    Private Function fcnGetFolder() As String()
        Dim sFolder As String = ""
        Dim DInfo As DirectoryInfo = New DirectoryInfo(PATH)
        Dim DirInfo, DirInfo_, DirInfo__ As DirectoryInfo
        ' Each top-level folder is added before its children, and each child before its own
        ' children, giving the parents-first order that fcnCreateFolderBackup walks.
        For Each DirInfo In DInfo.GetDirectories
            sFolder &= DirInfo.Name + ";"
            If DirInfo.GetDirectories.Length > 0 Then
                For Each DirInfo_ In DirInfo.GetDirectories
                    ' Paths are built from the Name of each ancestor folder, not from FullName, so
                    ' they stay relative to PATH and can be joined to PATH_BACKUP.
                    sFolder &= DirInfo.Name + "\" + DirInfo_.Name + ";"

                    If DirInfo_.GetDirectories.Length > 0 Then
                        For Each DirInfo__ In DirInfo_.GetDirectories
                            ' This is the deepest level visited; folders inside DirInfo__ are
                            ' never opened.
                            sFolder &= DirInfo.Name + "\" + DirInfo_.Name + "\" + DirInfo__.Name + ";"
                        Next
                    End If

                Next
            End If
        Next
        DInfo = Nothing
        Return sFolder.Split(";".ToCharArray, StringSplitOptions.RemoveEmptyEntries)
    End Function

    ''' <summary>
    ''' hàm dùng để tạo thư mục backup
    ''' </summary>
    ''' <returns>trả về thành công hay thất bại</returns>
    ''' <remarks></remarks>
    Public Function fcnCreateFolderBackup() As Boolean
        ' Stays False unless every folder returned by fcnGetFolder exists under PATH_BACKUP
        ' afterwards. The first failure is logged and ends the loop, and folders already created
        ' stay in place.
        Dim rtnCreateFolderBackup As Boolean = False
        Try
            'Path_BackUp
            Dim arrFolder() As String = fcnGetFolder()
            Dim DInfo As DirectoryInfo
            ' An empty folder list skips the loop and still returns True, so a PATH with no
            ' subfolders needs nothing created.
            For i As Integer = 0 To arrFolder.Length - 1
                ' Replacing the backslash with the platform separator leaves the path unchanged on
                ' Windows and makes it native elsewhere. For example, bak plus A\B becomes bak/A/B
                ' where the separator is a slash.
                DInfo = New DirectoryInfo((PATH_BACKUP + "\" + arrFolder(i)).Replace("\"c, IO.Path.DirectorySeparatorChar))
                ' Existing folders are left as they are, so a repeated backup reuses the tree
                ' instead of failing.
                If DInfo.Exists = False Then
                    DInfo.Create()
                End If
                DInfo = Nothing
            Next
            rtnCreateFolderBackup = True
        Catch ex As Exception
            ' The caller sees only False; the backup path and the exception message go to the log.
            Call subWriteLog("clsVersion.fcnCreateFolderBackup", PATH_BACKUP, ex.Message)
        Finally
            ' Forces a garbage collection whether or not the loop succeeded; it has no effect on
            ' the return value.
            GC.Collect()
        End Try
        Return rtnCreateFolderBackup
    End Function

    ''' <summary>
    ''' hàm dùng để dừng chương trình trước khi update
    ''' </summary>
    ''' <returns>trả về thành công hay thất bại</returns>
    ''' <remarks></remarks>
    Public Function StopProgram() As Boolean
        ' Becomes True once Kill has been called on every process named Program_Name, including
        ' when none is running. The first Kill that throws, for example on a process that already
        ' exited or one the caller may not end, stops the loop and leaves the result False.
        Dim rtnStopProgram As Boolean = False
        Try
            For Each pcs As Process In Process.GetProcessesByName(Program_Name)
                ' Kill asks for termination and returns without waiting for the process to exit,
                ' so a killed process may still hold its files for a short time after this method
                ' returns.
                pcs.Kill()
            Next
            rtnStopProgram = True
        Catch ex As Exception
            ' The program name is logged as context, so the log shows which process list was being
            ' stopped.
            Call subWriteLog("clsVesion.StopProgram", Program_Name, ex.Message)
        End Try
        Return rtnStopProgram
    End Function

    ''' <summary>
    ''' hàm dùng để copy file cũ trong PT_DIR qua thư mục backup
    ''' </summary>
    ''' <param name="fileName">danh sách file cần copy</param>
    ''' <returns>trả về thành công hay thất bại</returns>
    ''' <remarks></remarks>
    Public Function fcnCopyBackupFile(ByVal fileName() As String) As Boolean
        ' True only when the backup folder tree was created and every listed file that exists
        ' under PATH was copied to the same relative path under PATH_BACKUP. Names are relative to
        ' PATH in the backslash form used by the fixed lists in this class: bin\x.dll is read from
        ' PATH\bin\x.dll and written to PATH_BACKUP\bin\x.dll. An empty list copies nothing and
        ' returns True. A null list throws inside the Try and returns False.
        Dim rtnCopyBackupFile As Boolean = False
        Try
            ' If building the folder tree fails, nothing is copied and the result stays False.
            If fcnCreateFolderBackup() = True Then
                Dim upFile As FileInfo
                Dim dwFile As FileInfo
                For i As Integer = 0 To fileName.Length - 1
                    ' Listed files that are absent from PATH are skipped without error, so a list
                    ' naming files this installation lacks still succeeds.
                    If File.Exists((PATH + "\" + fileName(i)).Replace("\"c, IO.Path.DirectorySeparatorChar)) = True Then
                        upFile = New FileInfo((PATH + "\" + fileName(i)).Replace("\"c, IO.Path.DirectorySeparatorChar))
                        ' The destination uses the same relative name as the source. A name with a
                        ' folder part depends on fcnCreateFolderBackup having made that folder,
                        ' because CopyTo does not create missing destination folders.
                        dwFile = New FileInfo((PATH_BACKUP + "\" + fileName(i)).Replace("\"c, IO.Path.DirectorySeparatorChar))
                        ' Setting the attributes of an existing backup copy to Normal removes a
                        ' read-only flag; without this, CopyTo with overwrite set would fail on
                        ' that file.
                        If dwFile.Exists = True Then
                            dwFile.Attributes = FileAttributes.Normal
                        End If

                        ' Overwrites any earlier backup of the same file, so a second run replaces
                        ' the older copy with what PATH holds now.
                        upFile.CopyTo(dwFile.FullName, True)

                        upFile = Nothing
                        dwFile = Nothing
                    End If
                Next
                rtnCopyBackupFile = True
            End If
        Catch ex As Exception
            ' An exception ends the loop. Files copied before it stay in PATH_BACKUP, and the
            ' result is False.
            Call subWriteLog("clsVersion.fcnCopyBackupFile", ex.Message)
        Finally
            GC.Collect()
        End Try
        Return rtnCopyBackupFile
    End Function

    ''' <summary>
    ''' hàm dùng để copy file mới cần update vào PT_Dir
    ''' </summary>
    ''' <returns>trả về thành công hay thất bại</returns>
    ''' <remarks>nếu có lỗi sẽ thực hiện import file update từ PT_Backup vào để rollback</remarks>
    Public Function fcnCopyNewFile() As Boolean
        ' True only when copying PATH_UPDATE over PATH finishes without an exception. When it
        ' throws, PATH_BACKUP is copied over PATH, and the result stays False even if that
        ' rollback succeeds.
        Dim rtnCopyNewFile As Boolean = False
        Try
            ' Copies the whole PATH_UPDATE tree. With UICancelOption.DoNothing, a cancel chosen in
            ' a shown dialog raises no exception, so a cancelled copy still reaches the True
            ' assignment.
            My.Computer.FileSystem.CopyDirectory(PATH_UPDATE, PATH, FileIO.UIOption.OnlyErrorDialogs, _
                                                 FileIO.UICancelOption.DoNothing)
            rtnCopyNewFile = True
        Catch ex As Exception
            Call subWriteLog("clsVersion.fcnCopyNewFile", ex.Message)
            Try
                ' The rollback restores only what PATH_BACKUP holds, which is the files
                ' fcnCopyBackupFile copied there. Files that the update added and that had no
                ' earlier version stay in PATH.
                My.Computer.FileSystem.CopyDirectory(PATH_BACKUP, PATH, FileIO.UIOption.OnlyErrorDialogs, FileIO.UICancelOption.DoNothing)
            Catch ex_ As Exception
                ' A failed rollback is only logged. The method still returns False, and PATH may
                ' then hold a mix of new and old files.
                Call subWriteLog("clsVersion.fcnCopyNewFile", "Rollback file Fail", ex.Message)
            End Try
        Finally
            ' Runs after both the normal path and the rollback path and does not change the
            ' result.
            GC.Collect()
        End Try
        Return rtnCopyNewFile
    End Function
#End Region

#Region "Check file"
    ''' <summary>
    ''' lấy ra danh sách file có trong com cần kiểm tra
    ''' </summary>
    ''' <returns>trả về danh sách file có trong COM</returns>
    ''' <remarks></remarks>
    Public Function fcnGetFile_COM() As String()
        ' Builds a fixed list of 18 relative file names: 14 in the folder root and four under
        ' Resources or vi-VN. Each name is followed by a semicolon, so the split leaves one empty
        ' piece at the end, which RemoveEmptyEntries drops. The order of the appends is the order
        ' of the result.
        Dim arrFile As String = ""
        arrFile &= "CERT.dll;"
        arrFile &= "Common.dll;"
        arrFile &= "co_fwfml32.dll;"
        arrFile &= "DBTools.dll;"
        arrFile &= "Dpapi.dll;"
        arrFile &= "FormCommon.dll;"
        arrFile &= "IBPSCommunication.exe;"
        arrFile &= "Ikeydll.dll;"
        arrFile &= "IkeySig.dll;"
        arrFile &= "Interop.Dialup.dll;"
        arrFile &= "LDialup.dll;"
        arrFile &= "libwscdnet.dll;"
        arrFile &= "simpdll.dll;"
        arrFile &= "ZLib.dll;"


        ' Entries with a folder part use a backslash, matching the relative form genFileVersion
        ' returns and the form fcnCopyBackupFile joins to PATH.
        arrFile &= "Resources\IBPSCommunication.MessageEN.resources;"
        arrFile &= "Resources\IBPSCommunication.MessageVI.resources;"
        arrFile &= "vi-VN\FormCommon.resources.dll;"
        arrFile &= "vi-VN\IBPSCommunication.resources.dll;"
        Return arrFile.Split(";".ToCharArray, StringSplitOptions.RemoveEmptyEntries)
    End Function

    ''' <summary>
    ''' lấy ra danh sách file có trong updater cần kiểm tra
    ''' </summary>
    ''' <returns>trả về danh sách file có trong updater</returns>
    ''' <remarks></remarks>
    Public Function fcnGetFile_UPDATER() As String()
        ' Same construction as fcnGetFile_COM, giving 11 names: nine in the root and two under
        ' vi-VN.
        Dim arrFile As String = ""
        arrFile &= "CERT.dll;"
        arrFile &= "Common.dll;"
        arrFile &= "co_fwfml32.dll;"
        arrFile &= "DBTools.dll;"
        arrFile &= "Dpapi.dll;"
        arrFile &= "FormCommon.dll;"
        arrFile &= "libwscdnet.dll;"
        arrFile &= "UpdateVersion.exe;"
        arrFile &= "ZLib.dll;"
        arrFile &= "vi-VN\FormCommon.resources.dll;"
        arrFile &= "vi-VN\UpdateVersion.resources.dll;"
        Return arrFile.Split(";".ToCharArray, StringSplitOptions.RemoveEmptyEntries)
    End Function

    ''' <summary>
    ''' hàm dùng để kiểm tra file có trong Framework
    ''' </summary>
    ''' <returns>trả về dang sách file đầy đủ trong Framework</returns>
    ''' <remarks></remarks>
    Public Function getFileVersion_CIWEB() As String()
        ' Returns 491 relative paths in append order, built the same way as the other fixed lists.
        ' Entries go at most three folders deep, for example a resource file under Modules, a
        ' module folder and App_LocalResources. That is the deepest level genFileVersion and
        ' fcnGetFolder reach, so every entry has a form those scans can produce.
        Dim arrFile As String = ""
        arrFile &= "CITAD.Master;"
        arrFile &= "Config.aspx;"
        arrFile &= "ConfigDB.Master;"
        arrFile &= "Default.aspx;"
        arrFile &= "error.aspx;"
        arrFile &= "Global.asax;"
        arrFile &= "testIKEY.aspx;"
        arrFile &= "web.config;"
        ' The resource entries come in pairs: a neutral .resx followed by a culture-specific .resx
        ' for the same page or resource set.
        arrFile &= "App_GlobalResources\Citad.resx;"
        arrFile &= "App_GlobalResources\Citad.vi-VN.resx;"
        arrFile &= "App_LocalResources\Default.aspx.resx;"
        arrFile &= "App_LocalResources\Default.aspx.vi-VN.resx;"
        arrFile &= "App_LocalResources\error.aspx.resx;"
        arrFile &= "App_LocalResources\error.aspx.vi-VN.resx;"
        ' Entries under bin are assemblies; bin\vi-VN holds a satellite resource assembly one
        ' folder deeper.
        arrFile &= "bin\AjaxControlToolkit.dll;"
        arrFile &= "bin\AJAXExtensionsToolbox.dll;"
        arrFile &= "bin\Castle.DynamicProxy.dll;"
        arrFile &= "bin\CITAD.BAOCAO.dll;"
        arrFile &= "bin\CITAD.Common.dll;"
        arrFile &= "bin\CITAD.Core.dll;"
        arrFile &= "bin\CITAD.Data.dll;"
        arrFile &= "bin\CITAD.MaHoa.dll;"
        arrFile &= "bin\CITAD.PREFIX.dll;"
        arrFile &= "bin\CITAD.Web.dll;"
        arrFile &= "bin\CITAD.WEB.VB.dll;"
        arrFile &= "bin\Iesi.Collections.dll;"
        arrFile &= "bin\log4net.dll;"
        arrFile &= "bin\NHibernate.dll;"
        arrFile &= "bin\NumberToChar.dll;"
        arrFile &= "bin\Oracle.DataAccess.dll;"
        arrFile &= "bin\ProjectBase.Utils.dll;"
        arrFile &= "bin\System.Data.OracleClient.dll;"
        arrFile &= "bin\vi-VN\CITAD.Web.resources.dll;"
        arrFile &= "Controls\ConfirmBox.ascx;"
        arrFile &= "Controls\MessageBox.ascx;"
        arrFile &= "css\citad.css;"
        arrFile &= "css\control.css;"
        arrFile &= "css\css.css;"
        arrFile &= "css\error.css;"
        arrFile &= "css\form.css;"
        arrFile &= "css\grid.css;"
        arrFile &= "css\layout.css;"
        arrFile &= "css\login.css;"
        arrFile &= "css\menu.css;"
        arrFile &= "css\messagebox.css;"
        arrFile &= "css\popup.css;"
        arrFile &= "css\toolbar.css;"
        arrFile &= "ESIGN\EnterPIN.aspx;"
        arrFile &= "ESIGN\IkeySig.ocx;"
        arrFile &= "ESIGN\App_LocalResources\EnterPIN.aspx.resx;"
        arrFile &= "ESIGN\App_LocalResources\EnterPIN.aspx.vi-VN.resx;"
        arrFile &= "Images\awaiting.gif;"
        arrFile &= "Images\banner.jpg;"
        arrFile &= "Images\Calendar.png;"
        arrFile &= "Images\citad-background-gray.jpg;"
        arrFile &= "Images\citad-background-white.jpg;"
        arrFile &= "Images\citad-banner.jpg;"
        arrFile &= "Images\citad-menu-background.jpg;"
        arrFile &= "Images\citad-menu-bullet-black.gif;"
        arrFile &= "Images\citad-menu-bullet-black.png;"
        arrFile &= "Images\citad-menu-bullet-orange.png;"
        arrFile &= "Images\citad-menu-bullet-red.gif;"
        arrFile &= "Images\citad-menu-bullet-red.png;"
        arrFile &= "Images\citad-menu-bullet.gif;"
        arrFile &= "Images\Group_Down.gif;"
        arrFile &= "Images\Group_Up.gif;"
        arrFile &= "Images\home.gif;"
        arrFile &= "Images\loading.gif;"
        arrFile &= "Images\logo_small.gif;"
        arrFile &= "Images\main-fotter.jpg;"
        arrFile &= "Images\main-top.jpg;"
        arrFile &= "Images\progressbar_long_green.gif;"
        ' Thumbs.db files in the image folders are listed like any other file, so they are part of
        ' the expected set.
        arrFile &= "Images\Thumbs.db;"
        arrFile &= "Images\title-bg.jpg;"
        arrFile &= "Images\title-center.jpg;"
        arrFile &= "Images\title-left.jpg;"
        arrFile &= "Images\title-right.gif;"
        arrFile &= "Images\warning.jpg;"
        arrFile &= "Images\Login\citad-logo.jpg;"
        arrFile &= "Images\Login\citad-logo.png;"
        arrFile &= "Images\Login\zalvirio.jpg;"
        arrFile &= "Images\Login\login-v_bar.jpg;"
        arrFile &= "Images\Login\password.png;"
        arrFile &= "Images\Login\personal.png;"
        arrFile &= "Images\Login\Thumbs.db;"
        arrFile &= "Images\Menu\add.gif;"
        arrFile &= "Images\Menu\approve.gif;"
        arrFile &= "Images\Menu\delete.gif;"
        arrFile &= "Images\Menu\exit.gif;"
        arrFile &= "Images\Menu\forward.gif;"
        arrFile &= "Images\Menu\gb.gif;"
        arrFile &= "Images\Menu\header.gif;"
        arrFile &= "Images\Menu\hold.gif;"
        arrFile &= "Images\Menu\home.gif;"
        arrFile &= "Images\Menu\open.gif;"
        arrFile &= "Images\Menu\pc_add.gif;"
        arrFile &= "Images\Menu\print.gif;"
        arrFile &= "Images\Menu\save.gif;"
        arrFile &= "Images\Menu\search.gif;"
        arrFile &= "Images\Menu\send.gif;"
        arrFile &= "Images\Menu\separator_h.gif;"
        arrFile &= "Images\Menu\Thumbs.db;"
        arrFile &= "Images\Menu\unhold.gif;"
        arrFile &= "Images\Menu\vn.gif;"
        arrFile &= "Images\MessageBox\Error.gif;"
        arrFile &= "Images\MessageBox\Error.jpg;"
        arrFile &= "Images\MessageBox\Info.gif;"
        arrFile &= "Images\MessageBox\Info.jpg;"
        arrFile &= "Images\MessageBox\marker_red.jpg;"
        arrFile &= "Images\MessageBox\MBox-bg.jpg;"
        arrFile &= "Images\MessageBox\Question.jpg;"
        arrFile &= "Images\MessageBox\Thumbs.db;"
        arrFile &= "Images\MessageBox\Tip.gif;"
        arrFile &= "Images\MessageBox\Warning.gif;"
        arrFile &= "Images\MessageBox\Warning.jpg;"
        arrFile &= "Images\toolbar\citad-toolbar-background.gif;"
        arrFile &= "Images\toolbar\citad-toolbar-left.gif;"
        arrFile &= "Images\toolbar\citad-toolbar-right.gif;"
        arrFile &= "Images\toolbar\citad-toolbar-sperator.gif;"
        arrFile &= "Images\toolbar\Thumbs.db;"
        arrFile &= "Install\Default.aspx;"
        arrFile &= "js\CITAD-prototype.js;"
        arrFile &= "js\pngfix.js;"
        arrFile &= "js\ValidatorCalloutBehavior.js;"
        ' From here on, each Modules subfolder lists its pages and then, for most pages, an
        ' App_LocalResources pair of neutral and vi-VN .resx files.
        arrFile &= "Modules\BangKeGiaoDichTrongNgay\BangKeGiaoDichTrongNgay.aspx;"
        arrFile &= "Modules\BangKeGiaoDichTrongNgay\App_LocalResources\BangKeGiaoDichTrongNgay.aspx.resx;"
        arrFile &= "Modules\BangKeGiaoDichTrongNgay\App_LocalResources\BangKeGiaoDichTrongNgay.aspx.vi-VN.resx;"
        arrFile &= "Modules\BangKetQuaGiaoDichCuoiNgay\BangKetQuaGiaoDichCuoiNgay.aspx;"
        arrFile &= "Modules\BangKetQuaGiaoDichCuoiNgay\App_LocalResources\BangKetQuaGiaoDichCuoiNgay.aspx.resx;"
        arrFile &= "Modules\BangKetQuaGiaoDichCuoiNgay\App_LocalResources\BangKetQuaGiaoDichCuoiNgay.aspx.vi-VN.resx;"
        arrFile &= "Modules\BangMaNganHang\frmBankDetail.aspx;"
        arrFile &= "Modules\BangMaNganHang\frmCIList.aspx;"
        arrFile &= "Modules\BangMaNganHang\App_LocalResources\frmBankDetail.aspx.resx;"
        arrFile &= "Modules\BangMaNganHang\App_LocalResources\frmBankDetail.aspx.Vi-vn.resx;"
        arrFile &= "Modules\BangMaNganHang\App_LocalResources\frmCIList.aspx.resx;"
        arrFile &= "Modules\BangMaNganHang\App_LocalResources\frmCIList.aspx.Vi-vn.resx;"
        arrFile &= "Modules\CanhBaoHanMucTongThe\frmWarning_Overall_Limit.aspx;"
        arrFile &= "Modules\CanhBaoHanMucTongThe\App_LocalResources\frmWarning_Overall_Limit.aspx.resx;"
        arrFile &= "Modules\CanhBaoHanMucTongThe\App_LocalResources\frmWarning_Overall_Limit.aspx.vi-VN.resx;"
        arrFile &= "Modules\CanhBaoSoDuTaiKhoan\frmWarning.aspx;"
        arrFile &= "Modules\CanhBaoSoDuTaiKhoan\App_LocalResources\frmWarning.aspx.resx;"
        arrFile &= "Modules\CanhBaoSoDuTaiKhoan\App_LocalResources\frmWarning.aspx.vi-VN.resx;"
        arrFile &= "Modules\CIGATEWAY_Monitoring\frmCIGateWayProc.aspx;"
        arrFile &= "Modules\CIGATEWAY_Monitoring\frmErrorList.aspx;"
        arrFile &= "Modules\CIGATEWAY_Monitoring\frmTrxCore_View.aspx;"
        arrFile &= "Modules\CIGATEWAY_Monitoring\ViewReports.aspx;"
        arrFile &= "Modules\CIGATEWAY_Monitoring\App_LocalResources\frmCIGateWayProc.aspx.resx;"
        arrFile &= "Modules\CIGATEWAY_Monitoring\App_LocalResources\frmCIGateWayProc.aspx.vi-VN.resx;"
        arrFile &= "Modules\CIGATEWAY_Monitoring\App_LocalResources\frmErrorList.aspx.resx;"
        arrFile &= "Modules\CIGATEWAY_Monitoring\App_LocalResources\frmErrorList.aspx.vi-VN.resx;"
        arrFile &= "Modules\CIGATEWAY_Monitoring\App_LocalResources\frmTrxCore_View.aspx.resx;"
        arrFile &= "Modules\CIGATEWAY_Monitoring\App_LocalResources\frmTrxCore_View.aspx.vi-VN.resx;"
        arrFile &= "Modules\CIGATEWAY_Monitoring\App_LocalResources\ViewReports.aspx.resx;"
        arrFile &= "Modules\CIGATEWAY_Monitoring\App_LocalResources\ViewReports.aspx.vi-VN.resx;"
        arrFile &= "Modules\Config\Config.aspx;"
        arrFile &= "Modules\Config\App_LocalResources\Config.aspx.resx;"
        arrFile &= "Modules\Config\App_LocalResources\Config.aspx.vi-VN.resx;"
        arrFile &= "Modules\DanhSachLoaiDichVu\DanhSachLoaiDichVu.aspx;"
        arrFile &= "Modules\DanhSachLoaiDichVu\App_LocalResources\DanhSachLoaiDichVu.aspx.resx;"
        arrFile &= "Modules\DanhSachLoaiDichVu\App_LocalResources\DanhSachLoaiDichVu.aspx.vi-VN.resx;"
        arrFile &= "Modules\DanhSachLoaiNghiepVu\frmOperation.aspx;"
        arrFile &= "Modules\DanhSachLoaiNghiepVu\frmOperation2.aspx;"
        arrFile &= "Modules\DanhSachLoaiNghiepVu\ListOperation.aspx;"
        arrFile &= "Modules\DanhSachLoaiNghiepVu\Operation.aspx;"
        arrFile &= "Modules\DanhSachLoaiNghiepVu\App_LocalResources\frmOperation.aspx.resx;"
        arrFile &= "Modules\DanhSachLoaiNghiepVu\App_LocalResources\frmOperation.aspx.vi-VN.resx;"
        arrFile &= "Modules\DanhSachLoaiNghiepVu\App_LocalResources\frmOperation2.aspx.resx;"
        arrFile &= "Modules\DanhSachLoaiNghiepVu\App_LocalResources\frmOperation2.aspx.vi-VN.resx;"
        arrFile &= "Modules\DanhSachLoaiNghiepVu\App_LocalResources\ListOperation.aspx.resx;"
        arrFile &= "Modules\DanhSachLoaiNghiepVu\App_LocalResources\ListOperation.aspx.vi-VN.resx;"
        arrFile &= "Modules\DanhSachLoaiNghiepVu\App_LocalResources\Operation.aspx.resx;"
        arrFile &= "Modules\DanhSachLoaiNghiepVu\App_LocalResources\Operation.aspx.vi-VN.resx;"
        arrFile &= "Modules\DanhSachNganHang\CIList.aspx;"
        arrFile &= "Modules\DanhSachNganHang\frmCiList.aspx;"
        arrFile &= "Modules\DanhSachNganHang\App_LocalResources\CIList.aspx.resx;"
        arrFile &= "Modules\DanhSachNganHang\App_LocalResources\CIList.aspx.vi-VN.resx;"
        arrFile &= "Modules\DanhSachNganHang\App_LocalResources\frmCiList.aspx.resx;"
        arrFile &= "Modules\DanhSachNganHang\App_LocalResources\frmCiList.aspx.vi-VN.resx;"
        arrFile &= "Modules\DoiChieu\Compare.aspx;"
        arrFile &= "Modules\DoiChieu\App_LocalResources\Compare.aspx.resx;"
        arrFile &= "Modules\DoiChieu\App_LocalResources\Compare.aspx.vi-VN.resx;"
        ' Some module folders also carry their own image files, listed under an image subfolder of
        ' that module.
        arrFile &= "Modules\DoiChieu\image\ajax-loader.gif;"
        arrFile &= "Modules\DoiChieu\image\awaiting.gif;"
        arrFile &= "Modules\DoiChieu\image\collapse_blue.jpg;"
        arrFile &= "Modules\DoiChieu\image\progressbar_long_green.gif;"
        arrFile &= "Modules\DuyetTraLoiLenhChuyenNoDenKhongXacNhan\PAD_Approve.aspx;"
        arrFile &= "Modules\DuyetTraLoiLenhChuyenNoDenKhongXacNhan\Trx_PAD_A.aspx;"
        arrFile &= "Modules\DuyetTraLoiLenhChuyenNoDenKhongXacNhan\App_LocalResources\PAD_Approve.aspx.resx;"
        arrFile &= "Modules\DuyetTraLoiLenhChuyenNoDenKhongXacNhan\App_LocalResources\PAD_Approve.aspx.vi-VN.resx;"
        arrFile &= "Modules\DuyetTraLoiLenhChuyenNoDenKhongXacNhan\App_LocalResources\Trx_PAD_A.aspx.resx;"
        arrFile &= "Modules\DuyetTraLoiLenhChuyenNoDenKhongXacNhan\App_LocalResources\Trx_PAD_A.aspx.vi-VN.resx;"
        arrFile &= "Modules\DuyetTraLoiTraSoatDen\frmLM_Approve.aspx;"
        arrFile &= "Modules\DuyetTraLoiTraSoatDen\frmTrx_LM_A.aspx;"
        arrFile &= "Modules\DuyetTraLoiTraSoatDen\App_LocalResources\frmLM_Approve.aspx.resx;"
        arrFile &= "Modules\DuyetTraLoiTraSoatDen\App_LocalResources\frmLM_Approve.aspx.vi-VN.resx;"
        arrFile &= "Modules\DuyetTraLoiTraSoatDen\App_LocalResources\frmTrx_LM_A.aspx.resx;"
        arrFile &= "Modules\DuyetTraLoiTraSoatDen\App_LocalResources\frmTrx_LM_A.aspx.vi-VN.resx;"
        arrFile &= "Modules\DuyetTraLoiYeuCauHoanChuyenDen\frmTrx_FR_A.aspx;"
        arrFile &= "Modules\DuyetTraLoiYeuCauHoanChuyenDen\frmTrx_FR_Approve.aspx;"
        arrFile &= "Modules\DuyetTraLoiYeuCauHoanChuyenDen\App_LocalResources\frmTrx_FR_A.aspx.resx;"
        arrFile &= "Modules\DuyetTraLoiYeuCauHoanChuyenDen\App_LocalResources\frmTrx_FR_A.aspx.vi-VN.resx;"
        arrFile &= "Modules\DuyetTraLoiYeuCauHoanChuyenDen\App_LocalResources\frmTrx_FR_Approve.aspx.resx;"
        arrFile &= "Modules\DuyetTraLoiYeuCauHoanChuyenDen\App_LocalResources\frmTrx_FR_Approve.aspx.vi-VN.resx;"
        arrFile &= "Modules\GiamSatTruyCapUngDung\frmUsing.aspx;"
        arrFile &= "Modules\GiamSatTruyCapUngDung\App_LocalResources\frmUsing.aspx.resx;"
        arrFile &= "Modules\GiamSatTruyCapUngDung\App_LocalResources\frmUsing.aspx.vi-VN.resx;"
        arrFile &= "Modules\GuiLaiLenhChuyenDi\frmReply_Trx.aspx;"
        arrFile &= "Modules\GuiLaiLenhChuyenDi\App_LocalResources\frmReply_Trx.aspx.resx;"
        arrFile &= "Modules\GuiLaiLenhChuyenDi\App_LocalResources\frmReply_Trx.aspx.vi-VN.resx;"
        arrFile &= "Modules\HienThiNoiDungLenhChuyenTien\frmTrx_View.aspx;"
        arrFile &= "Modules\HienThiNoiDungLenhChuyenTien\App_LocalResources\frmTrx_View.aspx.resx;"
        arrFile &= "Modules\HienThiNoiDungLenhChuyenTien\App_LocalResources\frmTrx_View.aspx.vi-VN.resx;"
        arrFile &= "Modules\HienThiNoiDungTraLoiHoanChuyenDen\frmFundReturnReply_View.aspx;"
        arrFile &= "Modules\HienThiNoiDungTraLoiHoanChuyenDen\App_LocalResources\frmFundReturnReply_View.aspx.resx;"
        arrFile &= "Modules\HienThiNoiDungTraLoiHoanChuyenDen\App_LocalResources\frmFundReturnReply_View.aspx.vi-VN.resx;"
        arrFile &= "Modules\HienThiNoiDungYeuCauHoanChuyen\frmFundReturn_View.aspx;"
        arrFile &= "Modules\HienThiNoiDungYeuCauHoanChuyen\App_LocalResources\frmFundReturnCreate.aspx.resx;"
        arrFile &= "Modules\HienThiNoiDungYeuCauHoanChuyen\App_LocalResources\frmFundReturnCreate.aspx.vi-VN.resx;"
        arrFile &= "Modules\HienThiNoiDungYeuCauTraSoat\frmLetterMsg_View.aspx;"
        arrFile &= "Modules\HienThiNoiDungYeuCauTraSoat\App_LocalResources\frmLetterMsg_View.aspx.resx;"
        arrFile &= "Modules\HienThiNoiDungYeuCauTraSoat\App_LocalResources\frmLetterMsg_View.aspx.vi-VN.resx;"
        arrFile &= "Modules\InGiayBao\InGiayBao.aspx;"
        arrFile &= "Modules\InGiayBao\App_LocalResources\InGiayBao.aspx.resx;"
        arrFile &= "Modules\InGiayBao\App_LocalResources\InGiayBao.aspx.vi-VN.resx;"
        arrFile &= "Modules\KhoaMoKhoaGiaoDich\KhoaMoKhoaGiaoDich.aspx;"
        arrFile &= "Modules\KhoaMoKhoaGiaoDich\App_LocalResources\KhoaMoKhoaGiaoDich.aspx.resx;"
        arrFile &= "Modules\KhoaMoKhoaGiaoDich\App_LocalResources\KhoaMoKhoaGiaoDich.aspx.vi-VN.resx;"
        arrFile &= "Modules\KiemSoatLenhChuyenDen\frmAppIncomm_PAD.aspx;"
        arrFile &= "Modules\KiemSoatLenhChuyenDen\frmApprove_FR.aspx;"
        arrFile &= "Modules\KiemSoatLenhChuyenDen\frmApprove_LMX.aspx;"
        arrFile &= "Modules\KiemSoatLenhChuyenDen\frmApprove_ORG.aspx;"
        arrFile &= "Modules\KiemSoatLenhChuyenDen\frmApprove_TrxIncom.aspx;"
        arrFile &= "Modules\KiemSoatLenhChuyenDen\frmA_FRX_Incom.aspx;"
        arrFile &= "Modules\KiemSoatLenhChuyenDen\frmLM_Approve.aspx;"
        arrFile &= "Modules\KiemSoatLenhChuyenDen\App_LocalResources\frmAppIncomm_PAD.aspx.resx;"
        arrFile &= "Modules\KiemSoatLenhChuyenDen\App_LocalResources\frmAppIncomm_PAD.aspx.vi-VN.resx;"
        arrFile &= "Modules\KiemSoatLenhChuyenDen\App_LocalResources\frmApprove_FR.aspx.resx;"
        arrFile &= "Modules\KiemSoatLenhChuyenDen\App_LocalResources\frmApprove_FR.aspx.vi-VN.resx;"
        arrFile &= "Modules\KiemSoatLenhChuyenDen\App_LocalResources\frmApprove_LMX.aspx.resx;"
        arrFile &= "Modules\KiemSoatLenhChuyenDen\App_LocalResources\frmApprove_LMX.aspx.vi-VN.resx;"
        arrFile &= "Modules\KiemSoatLenhChuyenDen\App_LocalResources\frmApprove_ORG.aspx.resx;"
        arrFile &= "Modules\KiemSoatLenhChuyenDen\App_LocalResources\frmApprove_ORG.aspx.vi-VN.resx;"
        arrFile &= "Modules\KiemSoatLenhChuyenDen\App_LocalResources\frmApprove_TrxIncom.aspx.resx;"
        arrFile &= "Modules\KiemSoatLenhChuyenDen\App_LocalResources\frmApprove_TrxIncom.aspx.vi-VN.resx;"
        arrFile &= "Modules\KiemSoatLenhChuyenDen\App_LocalResources\frmA_FRX_Incom.aspx.resx;"
        arrFile &= "Modules\KiemSoatLenhChuyenDen\App_LocalResources\frmA_FRX_Incom.aspx.vi-VN.resx;"
        arrFile &= "Modules\KiemSoatLenhChuyenDen\App_LocalResources\frmLM_Approve.aspx.resx;"
        arrFile &= "Modules\KiemSoatLenhChuyenDen\App_LocalResources\frmLM_Approve.aspx.vi-VN.resx;"
        arrFile &= "Modules\KiemSoatLenhChuyenTien\frmApprove.aspx;"
        arrFile &= "Modules\KiemSoatLenhChuyenTien\frmDetailApprove.aspx;"
        arrFile &= "Modules\KiemSoatLenhChuyenTien\App_LocalResources\frmApprove.aspx.resx;"
        arrFile &= "Modules\KiemSoatLenhChuyenTien\App_LocalResources\frmApprove.aspx.vi-VN.resx;"
        arrFile &= "Modules\KiemSoatLenhChuyenTien\App_LocalResources\frmDetailApprove.aspx.resx;"
        arrFile &= "Modules\KiemSoatLenhChuyenTien\App_LocalResources\frmDetailApprove.aspx.vi-VN.resx;"
        arrFile &= "Modules\KiemSoatLenhDangKyCanhBao\frmAppWarning.aspx;"
        arrFile &= "Modules\KiemSoatLenhDangKyCanhBao\App_LocalResources\frmAppWarning.aspx.resx;"
        arrFile &= "Modules\KiemSoatLenhDangKyCanhBao\App_LocalResources\frmAppWarning.aspx.vi-VN.resx;"
        arrFile &= "Modules\KiemSoatLenhHoanChuyen\frmFundReturnApprove.aspx;"
        arrFile &= "Modules\KiemSoatLenhHoanChuyen\frmFundReturnApprove_List.aspx;"
        arrFile &= "Modules\KiemSoatLenhHoanChuyen\App_LocalResources\frmFundReturnApprove.aspx.resx;"
        arrFile &= "Modules\KiemSoatLenhHoanChuyen\App_LocalResources\frmFundReturnApprove.aspx.vi-VN.resx;"
        arrFile &= "Modules\KiemSoatLenhHoanChuyen\App_LocalResources\frmFundReturnApprove_List.aspx.resx;"
        arrFile &= "Modules\KiemSoatLenhHoanChuyen\App_LocalResources\frmFundReturnApprove_List.aspx.vi-VN.resx;"
        arrFile &= "Modules\KiemSoatLenhHuyGiaoDich\AppCancel.aspx;"
        arrFile &= "Modules\KiemSoatLenhHuyGiaoDich\DetailAppCancel.aspx;"
        arrFile &= "Modules\KiemSoatLenhHuyGiaoDich\App_LocalResources\AppCancel.aspx.resx;"
        arrFile &= "Modules\KiemSoatLenhHuyGiaoDich\App_LocalResources\AppCancel.aspx.vi-VN.resx;"
        arrFile &= "Modules\KiemSoatLenhHuyGiaoDich\App_LocalResources\DetailAppCancel.aspx.resx;"
        arrFile &= "Modules\KiemSoatLenhHuyGiaoDich\App_LocalResources\DetailAppCancel.aspx.vi-VN.resx;"
        arrFile &= "Modules\KiemSoatLenhTraSoat\frmLetterMsgApprove.aspx;"
        arrFile &= "Modules\KiemSoatLenhTraSoat\frmLetterMsgApprove_List.aspx;"
        arrFile &= "Modules\KiemSoatLenhTraSoat\App_LocalResources\frmLetterMsgApprove.aspx.resx;"
        arrFile &= "Modules\KiemSoatLenhTraSoat\App_LocalResources\frmLetterMsgApprove.aspx.vi-VN.resx;"
        arrFile &= "Modules\KiemSoatLenhTraSoat\App_LocalResources\frmLetterMsgApprove_List.aspx.resx;"
        arrFile &= "Modules\KiemSoatLenhTraSoat\App_LocalResources\frmLetterMsgApprove_List.aspx.vi-VN.resx;"
        arrFile &= "Modules\KiemSoatYeuCauKhoiPhucDuLieuTuRPC\frmRestoreFromRPCApprove.aspx;"
        arrFile &= "Modules\KiemSoatYeuCauKhoiPhucDuLieuTuRPC\frmRestoreFromRPCApprove_List.aspx;"
        arrFile &= "Modules\KiemSoatYeuCauKhoiPhucDuLieuTuRPC\App_LocalResources\frmRestoreFromRPCApprove.aspx.resx;"
        arrFile &= "Modules\KiemSoatYeuCauKhoiPhucDuLieuTuRPC\App_LocalResources\frmRestoreFromRPCApprove.aspx.vi-VN.resx;"
        arrFile &= "Modules\KiemSoatYeuCauKhoiPhucDuLieuTuRPC\App_LocalResources\frmRestoreFromRPCApprove_List.aspx.resx;"
        arrFile &= "Modules\KiemSoatYeuCauKhoiPhucDuLieuTuRPC\App_LocalResources\frmRestoreFromRPCApprove_List.aspx.vi-VN.resx;"
        arrFile &= "Modules\KiemTraLenhChuyenTien\frmConf.aspx;"
        arrFile &= "Modules\KiemTraLenhChuyenTien\frmDetailConf.aspx;"
        arrFile &= "Modules\KiemTraLenhChuyenTien\App_LocalResources\frmConf.aspx.resx;"
        arrFile &= "Modules\KiemTraLenhChuyenTien\App_LocalResources\frmConf.aspx.vi-VN.resx;"
        arrFile &= "Modules\KiemTraLenhChuyenTien\App_LocalResources\frmDetailConf.aspx.resx;"
        arrFile &= "Modules\KiemTraLenhChuyenTien\App_LocalResources\frmDetailConf.aspx.vi-VN.resx;"
        arrFile &= "Modules\LenhChuyenTienDiChoXuLy\NoResponse.aspx;"
        arrFile &= "Modules\LenhChuyenTienDiChoXuLy\App_LocalResources\NoResponse.aspx.resx;"
        arrFile &= "Modules\LenhChuyenTienDiChoXuLy\App_LocalResources\NoResponse.aspx.vi-VN.resx;"
        arrFile &= "Modules\LoaiNghiepVu\frmOperation1Detail.aspx;"
        arrFile &= "Modules\LoaiNghiepVu\frmOperation1List.aspx;"
        arrFile &= "Modules\LoaiNghiepVu\frmOperation2Detail.aspx;"
        arrFile &= "Modules\LoaiNghiepVu\frmOperation2List.aspx;"
        arrFile &= "Modules\LoaiNghiepVu\App_LocalResources\frmOperation1Detail.aspx.resx;"
        arrFile &= "Modules\LoaiNghiepVu\App_LocalResources\frmOperation1Detail.aspx.vi-VN.resx;"
        arrFile &= "Modules\LoaiNghiepVu\App_LocalResources\frmOperation1List.aspx.resx;"
        arrFile &= "Modules\LoaiNghiepVu\App_LocalResources\frmOperation1List.aspx.vi-VN.resx;"
        arrFile &= "Modules\LoaiNghiepVu\App_LocalResources\frmOperation2Detail.aspx.resx;"
        arrFile &= "Modules\LoaiNghiepVu\App_LocalResources\frmOperation2Detail.aspx.vi-VN.resx;"
        arrFile &= "Modules\LoaiNghiepVu\App_LocalResources\frmOperation2List.aspx.resx;"
        arrFile &= "Modules\LoaiNghiepVu\App_LocalResources\frmOperation2List.aspx.vi-VN.resx;"
        arrFile &= "Modules\Login\ChangePass.aspx;"
        arrFile &= "Modules\Login\frmChangePass.aspx;"
        arrFile &= "Modules\Login\frmlogin.aspx;"
        arrFile &= "Modules\Login\App_LocalResources\ChangePass.aspx.resx;"
        arrFile &= "Modules\Login\App_LocalResources\ChangePass.aspx.vi-VN.resx;"
        arrFile &= "Modules\Login\App_LocalResources\frmChangePass.aspx.resx;"
        arrFile &= "Modules\Login\App_LocalResources\frmChangePass.aspx.vi-VN.resx;"
        arrFile &= "Modules\Login\App_LocalResources\frmLogin.aspx.resx;"
        arrFile &= "Modules\Login\App_LocalResources\frmLogin.aspx.vi-VN.resx;"
        arrFile &= "Modules\LyDoThoaiDuyet\frmReason.aspx;"
        arrFile &= "Modules\LyDoThoaiDuyet\App_LocalResources\frmReason.aspx.resx;"
        arrFile &= "Modules\LyDoThoaiDuyet\App_LocalResources\frmReason.aspx.vi-VN.resx;"
        arrFile &= "Modules\Main\frmMain.aspx;"
        arrFile &= "Modules\Main\App_LocalResources\frmMain.aspx.resx;"
        arrFile &= "Modules\Main\App_LocalResources\frmMain.aspx.vi-VN.resx;"
        arrFile &= "Modules\MayThamGiaHeThong\PCDetail.aspx;"
        arrFile &= "Modules\MayThamGiaHeThong\PCList.aspx;"
        arrFile &= "Modules\MayThamGiaHeThong\RegisterPC.aspx;"
        arrFile &= "Modules\MayThamGiaHeThong\App_LocalResources\PCDetail.aspx.resx;"
        arrFile &= "Modules\MayThamGiaHeThong\App_LocalResources\PCDetail.aspx.vi-VN.resx;"
        arrFile &= "Modules\MayThamGiaHeThong\App_LocalResources\PCList.aspx.resx;"
        arrFile &= "Modules\MayThamGiaHeThong\App_LocalResources\PCList.aspx.vi-VN.resx;"
        arrFile &= "Modules\MayThamGiaHeThong\App_LocalResources\RegisterPC.aspx.resx;"
        arrFile &= "Modules\MayThamGiaHeThong\App_LocalResources\RegisterPC.aspx.vi-VN.resx;"
        arrFile &= "Modules\NhapLuyKe\NhapLuyKe.aspx;"
        arrFile &= "Modules\NhapLuyKe\App_LocalResources\NhapLuyKe.aspx.resx;"
        arrFile &= "Modules\NhapLuyKe\App_LocalResources\NhapLuyKe.aspx.vi-VN.resx;"
        arrFile &= "Modules\PhanQuyenChoNhomNguoiSuDung\Group_RIGHT.aspx;"
        arrFile &= "Modules\PhanQuyenChoNhomNguoiSuDung\App_LocalResources\Group_RIGHT.aspx.resx;"
        arrFile &= "Modules\PhanQuyenChoNhomNguoiSuDung\App_LocalResources\Group_RIGHT.aspx.vi-VN.resx;"
        arrFile &= "Modules\PhucHoiTaiCI\Restore.aspx;"
        arrFile &= "Modules\PhucHoiTaiCI\App_LocalResources\Restore.aspx.resx;"
        arrFile &= "Modules\PhucHoiTaiCI\App_LocalResources\Restore.aspx.vi-VN.resx;"
        arrFile &= "Modules\SaoLuuTaiCI\Backup.aspx;"
        arrFile &= "Modules\SaoLuuTaiCI\App_LocalResources\Backup.aspx.resx;"
        arrFile &= "Modules\SaoLuuTaiCI\App_LocalResources\Backup.aspx.vi-VN.resx;"
        arrFile &= "Modules\TaoLenhChuyenTien\frmDetailOrg.aspx;"
        arrFile &= "Modules\TaoLenhChuyenTien\frmOrg.aspx;"
        arrFile &= "Modules\TaoLenhChuyenTien\App_LocalResources\frmDetailOrg.aspx.resx;"
        arrFile &= "Modules\TaoLenhChuyenTien\App_LocalResources\frmDetailOrg.aspx.vi-VN.resx;"
        arrFile &= "Modules\TaoLenhChuyenTien\App_LocalResources\frmOrg.aspx.resx;"
        arrFile &= "Modules\TaoLenhChuyenTien\App_LocalResources\frmOrg.aspx.vi-VN.resx;"
        arrFile &= "Modules\TaoLenhDangKyCanhBao\frmRegWarning.aspx;"
        arrFile &= "Modules\TaoLenhDangKyCanhBao\frmWarning.aspx;"
        arrFile &= "Modules\TaoLenhDangKyCanhBao\App_LocalResources\frmRegWarning.aspx.resx;"
        arrFile &= "Modules\TaoLenhDangKyCanhBao\App_LocalResources\frmRegWarning.aspx.vi-VN.resx;"
        arrFile &= "Modules\TaoLenhDangKyCanhBao\App_LocalResources\frmWarning.aspx.resx;"
        arrFile &= "Modules\TaoLenhDangKyCanhBao\App_LocalResources\frmWarning.aspx.vi-VN.resx;"
        arrFile &= "Modules\TaoLenhHoanChuyen\frmFundReturnCreate.aspx;"
        arrFile &= "Modules\TaoLenhHoanChuyen\frmFundReturnCreate_List.aspx;"
        arrFile &= "Modules\TaoLenhHoanChuyen\App_LocalResources\frmFundReturnCreate.aspx.resx;"
        arrFile &= "Modules\TaoLenhHoanChuyen\App_LocalResources\frmFundReturnCreate.aspx.vi-VN.resx;"
        arrFile &= "Modules\TaoLenhHoanChuyen\App_LocalResources\frmFundReturnCreate_List.aspx.resx;"
        arrFile &= "Modules\TaoLenhHoanChuyen\App_LocalResources\frmFundReturnCreate_List.aspx.vi-VN.resx;"
        arrFile &= "Modules\TaoLenhHuyGiaoDich\Cancel.aspx;"
        arrFile &= "Modules\TaoLenhHuyGiaoDich\DetailCancel.aspx;"
        arrFile &= "Modules\TaoLenhHuyGiaoDich\App_LocalResources\Cancel.aspx.resx;"
        arrFile &= "Modules\TaoLenhHuyGiaoDich\App_LocalResources\Cancel.aspx.vi-VN.resx;"
        arrFile &= "Modules\TaoLenhHuyGiaoDich\App_LocalResources\DetailCancel.aspx.resx;"
        arrFile &= "Modules\TaoLenhHuyGiaoDich\App_LocalResources\DetailCancel.aspx.vi-VN.resx;"
        arrFile &= "Modules\TaoLenhTraSoat\frmLetterMsgCreate.aspx;"
        arrFile &= "Modules\TaoLenhTraSoat\frmLetterMsgCreate_List.aspx;"
        arrFile &= "Modules\TaoLenhTraSoat\App_LocalResources\frmLetterMsgCreate.aspx.resx;"
        arrFile &= "Modules\TaoLenhTraSoat\App_LocalResources\frmLetterMsgCreate.aspx.vi-VN.resx;"
        arrFile &= "Modules\TaoLenhTraSoat\App_LocalResources\frmLetterMsgCreate_List.aspx.resx;"
        arrFile &= "Modules\TaoLenhTraSoat\App_LocalResources\frmLetterMsgCreate_List.aspx.vi-VN.resx;"
        arrFile &= "Modules\TaoNguoiSuDung\UserDetail.aspx;"
        arrFile &= "Modules\TaoNguoiSuDung\UserList.aspx;"
        arrFile &= "Modules\TaoNguoiSuDung\App_LocalResources\UserDetail.aspx.resx;"
        arrFile &= "Modules\TaoNguoiSuDung\App_LocalResources\UserDetail.aspx.vi-VN.resx;"
        arrFile &= "Modules\TaoNguoiSuDung\App_LocalResources\UserList.aspx.resx;"
        arrFile &= "Modules\TaoNguoiSuDung\App_LocalResources\UserList.aspx.vi-VN.resx;"
        arrFile &= "Modules\TaoNhomNguoiSuDung\GroupDetail.aspx;"
        arrFile &= "Modules\TaoNhomNguoiSuDung\GroupList.aspx;"
        arrFile &= "Modules\TaoNhomNguoiSuDung\App_LocalResources\GroupDetail.aspx.resx;"
        arrFile &= "Modules\TaoNhomNguoiSuDung\App_LocalResources\GroupDetail.aspx.vi-VN.resx;"
        arrFile &= "Modules\TaoNhomNguoiSuDung\App_LocalResources\GroupList.aspx.resx;"
        arrFile &= "Modules\TaoNhomNguoiSuDung\App_LocalResources\GroupList.aspx.vi-VN.resx;"
        arrFile &= "Modules\TaoTraLoiLenhChuyenNoDenKhongXacNhan\frmPAD_Create.aspx;"
        arrFile &= "Modules\TaoTraLoiLenhChuyenNoDenKhongXacNhan\frmTrx_PAD_C.aspx;"
        arrFile &= "Modules\TaoTraLoiLenhChuyenNoDenKhongXacNhan\App_LocalResources\frmPAD_Create.aspx.resx;"
        arrFile &= "Modules\TaoTraLoiLenhChuyenNoDenKhongXacNhan\App_LocalResources\frmPAD_Create.aspx.vi-VN.resx;"
        arrFile &= "Modules\TaoTraLoiLenhChuyenNoDenKhongXacNhan\App_LocalResources\frmTrx_PAD_C.aspx.resx;"
        arrFile &= "Modules\TaoTraLoiLenhChuyenNoDenKhongXacNhan\App_LocalResources\frmTrx_PAD_C.aspx.vi-VN.resx;"
        arrFile &= "Modules\TaoTraLoiTraSoatDen\DanhSachLenhTraSoatDen.aspx;"
        arrFile &= "Modules\TaoTraLoiTraSoatDen\TaoLenhTraLoiTraSoatDen.aspx;"
        arrFile &= "Modules\TaoTraLoiTraSoatDen\App_LocalResources\DanhSachLenhTraSoatDen.aspx.resx;"
        arrFile &= "Modules\TaoTraLoiTraSoatDen\App_LocalResources\DanhSachLenhTraSoatDen.aspx.vi-VN.resx;"
        arrFile &= "Modules\TaoTraLoiTraSoatDen\App_LocalResources\TaoLenhTraLoiTraSoatDen.aspx.resx;"
        arrFile &= "Modules\TaoTraLoiTraSoatDen\App_LocalResources\TaoLenhTraLoiTraSoatDen.aspx.vi-VN.resx;"
        arrFile &= "Modules\TaoTraLoiYeuCauHoanChuyenDen\frmFR_Create.aspx;"
        arrFile &= "Modules\TaoTraLoiYeuCauHoanChuyenDen\frmTrx_FR_C.aspx;"
        arrFile &= "Modules\TaoTraLoiYeuCauHoanChuyenDen\App_LocalResources\frmFR_Create.aspx.resx;"
        arrFile &= "Modules\TaoTraLoiYeuCauHoanChuyenDen\App_LocalResources\frmFR_Create.aspx.vi-VN.resx;"
        arrFile &= "Modules\TaoTraLoiYeuCauHoanChuyenDen\App_LocalResources\frmTrx_FR_C.aspx.resx;"
        arrFile &= "Modules\TaoTraLoiYeuCauHoanChuyenDen\App_LocalResources\frmTrx_FR_C.aspx.vi-VN.resx;"
        arrFile &= "Modules\TaoYeuCauKhoiPhucDuLieuTuRPC\frmRestoreFromRPCCreate.aspx;"
        arrFile &= "Modules\TaoYeuCauKhoiPhucDuLieuTuRPC\frmRestoreFromRPCCreate_List.aspx;"
        arrFile &= "Modules\TaoYeuCauKhoiPhucDuLieuTuRPC\App_LocalResources\frmRestoreFromRPCCreate.aspx.resx;"
        arrFile &= "Modules\TaoYeuCauKhoiPhucDuLieuTuRPC\App_LocalResources\frmRestoreFromRPCCreate.aspx.vi-VN.resx;"
        arrFile &= "Modules\TaoYeuCauKhoiPhucDuLieuTuRPC\App_LocalResources\frmRestoreFromRPCCreate_List.aspx.resx;"
        arrFile &= "Modules\TaoYeuCauKhoiPhucDuLieuTuRPC\App_LocalResources\frmRestoreFromRPCCreate_List.aspx.vi-VN.resx;"
        arrFile &= "Modules\ThongKeHetHanMatKhau\PasswordExpire.aspx;"
        arrFile &= "Modules\ThongKeHetHanMatKhau\App_LocalResources\PasswordExpire.aspx.resx;"
        arrFile &= "Modules\ThongKeHetHanMatKhau\App_LocalResources\PasswordExpire.aspx.vi-VN.resx;"
        arrFile &= "Modules\ThongKeKhongSuDungChuongTrinh\NotUsing.aspx;"
        arrFile &= "Modules\ThongKeKhongSuDungChuongTrinh\App_LocalResources\NotUsing.aspx.resx;"
        arrFile &= "Modules\ThongKeKhongSuDungChuongTrinh\App_LocalResources\NotUsing.aspx.vi-VN.resx;"
        arrFile &= "Modules\ThongKeThongTinSuDungChuongTrinh\Audit.aspx;"
        arrFile &= "Modules\ThongKeThongTinSuDungChuongTrinh\App_LocalResources\Audit.aspx.resx;"
        arrFile &= "Modules\ThongKeThongTinSuDungChuongTrinh\App_LocalResources\Audit.aspx.vi-VN.resx;"
        arrFile &= "Modules\ThongKeTruyCapUngDung\frmUserLog.aspx;"
        arrFile &= "Modules\ThongKeTruyCapUngDung\App_LocalResources\frmUserLog.aspx.resx;"
        arrFile &= "Modules\ThongKeTruyCapUngDung\App_LocalResources\frmUserLog.aspx.vi-VN.resx;"
        arrFile &= "Modules\ThongTinHeThongNganHang\frmCIInformation.aspx;"
        arrFile &= "Modules\ThongTinHeThongNganHang\frmENV_CONTROL.aspx;"
        arrFile &= "Modules\ThongTinHeThongNganHang\frmEnv_Control_Detail.aspx;"
        arrFile &= "Modules\ThongTinHeThongNganHang\frmEnv_Control_List.aspx;"
        arrFile &= "Modules\ThongTinHeThongNganHang\App_LocalResources\frmCIInformation.aspx.resx;"
        arrFile &= "Modules\ThongTinHeThongNganHang\App_LocalResources\frmCIInformation.aspx.vi-VN.resx;"
        arrFile &= "Modules\ThongTinHeThongNganHang\App_LocalResources\frmENV_CONTROL.aspx.resx;"
        arrFile &= "Modules\ThongTinHeThongNganHang\App_LocalResources\frmENV_CONTROL.aspx.vi-VN.resx;"
        arrFile &= "Modules\TinhTrangDichVuVaThongBaoLoi\frmDetailMsgStatus.aspx;"
        arrFile &= "Modules\TinhTrangDichVuVaThongBaoLoi\frmDetailMsgStatusRPC.aspx;"
        arrFile &= "Modules\TinhTrangDichVuVaThongBaoLoi\frmDetailService.aspx;"
        arrFile &= "Modules\TinhTrangDichVuVaThongBaoLoi\frmFileTrx.aspx;"
        arrFile &= "Modules\TinhTrangDichVuVaThongBaoLoi\frmMsgStatus.aspx;"
        arrFile &= "Modules\TinhTrangDichVuVaThongBaoLoi\frmMsgStatusRPC.aspx;"
        arrFile &= "Modules\TinhTrangDichVuVaThongBaoLoi\frmService.aspx;"
        arrFile &= "Modules\TinhTrangDichVuVaThongBaoLoi\App_LocalResources\frmDetailMsgStatus.aspx.resx;"
        arrFile &= "Modules\TinhTrangDichVuVaThongBaoLoi\App_LocalResources\frmDetailMsgStatus.aspx.vi-VN.resx;"
        arrFile &= "Modules\TinhTrangDichVuVaThongBaoLoi\App_LocalResources\frmDetailMsgStatusRPC.aspx.resx;"
        arrFile &= "Modules\TinhTrangDichVuVaThongBaoLoi\App_LocalResources\frmDetailMsgStatusRPC.aspx.vi-VN.resx;"
        arrFile &= "Modules\TinhTrangDichVuVaThongBaoLoi\App_LocalResources\frmDetailService.aspx.resx;"
        arrFile &= "Modules\TinhTrangDichVuVaThongBaoLoi\App_LocalResources\frmDetailService.aspx.vi-VN.resx;"
        arrFile &= "Modules\TinhTrangDichVuVaThongBaoLoi\App_LocalResources\frmFileTrx.aspx.resx;"
        arrFile &= "Modules\TinhTrangDichVuVaThongBaoLoi\App_LocalResources\frmFileTrx.aspx.vi-Vn.resx;"
        arrFile &= "Modules\TinhTrangDichVuVaThongBaoLoi\App_LocalResources\frmMsgStatus.aspx.resx;"
        arrFile &= "Modules\TinhTrangDichVuVaThongBaoLoi\App_LocalResources\frmMsgStatus.aspx.vi-VN.resx;"
        arrFile &= "Modules\TinhTrangDichVuVaThongBaoLoi\App_LocalResources\frmMsgStatusRPC.aspx.resx;"
        arrFile &= "Modules\TinhTrangDichVuVaThongBaoLoi\App_LocalResources\frmMsgStatusRPC.aspx.vi-VN.resx;"
        arrFile &= "Modules\TinhTrangDichVuVaThongBaoLoi\App_LocalResources\frmService.aspx.resx;"
        arrFile &= "Modules\TinhTrangDichVuVaThongBaoLoi\App_LocalResources\frmService.aspx.vi-VN.resx;"
        arrFile &= "Modules\TraCuuDuLieu\frmLookUp_Trx.aspx;"
        arrFile &= "Modules\TraCuuDuLieu\App_LocalResources\frmLookUp_Trx.aspx.resx;"
        arrFile &= "Modules\TraCuuDuLieu\App_LocalResources\frmLookUp_Trx.aspx.vi-VN.resx;"
        arrFile &= "Modules\VanTinHanMucTongThe\frmINQ_Overall_Limit.aspx;"
        arrFile &= "Modules\VanTinHanMucTongThe\App_LocalResources\frmINQ_Overall_Limit.aspx.resx;"
        arrFile &= "Modules\VanTinHanMucTongThe\App_LocalResources\frmINQ_Overall_Limit.aspx.vi-VN.resx;"
        arrFile &= "Modules\VanTinLenhChuyenTienDi\frmTrxInqDetail.aspx;"
        arrFile &= "Modules\VanTinLenhChuyenTienDi\frmTrxInqList.aspx;"
        arrFile &= "Modules\VanTinLenhChuyenTienDi\App_LocalResources\frmTrxInqDetail.aspx.resx;"
        arrFile &= "Modules\VanTinLenhChuyenTienDi\App_LocalResources\frmTrxInqDetail.aspx.vi-VN.resx;"
        arrFile &= "Modules\VanTinLenhChuyenTienDi\App_LocalResources\frmTrxInqList.aspx.resx;"
        arrFile &= "Modules\VanTinLenhChuyenTienDi\App_LocalResources\frmTrxInqList.aspx.vi-VN.resx;"
        arrFile &= "Modules\VanTinSoDuTaiKhoanQuyetToanVaHanMucThauChi\frmINQ_Balance.aspx;"
        arrFile &= "Modules\VanTinSoDuTaiKhoanQuyetToanVaHanMucThauChi\App_LocalResources\frmINQ_Balance.aspx.resx;"
        arrFile &= "Modules\VanTinSoDuTaiKhoanQuyetToanVaHanMucThauChi\App_LocalResources\frmINQ_Balance.aspx.vi-VN.resx;"
        arrFile &= "Modules\ViewReport\XemBaoCao.aspx;"
        arrFile &= "Modules\ViewReport\App_LocalResources\XemBaoCao.aspx.resx;"
        arrFile &= "Modules\ViewReport\App_LocalResources\XemBaoCao.aspx.vi-VN.resx;"
        ' Report definition files sit at the same three-folder depth as the App_LocalResources
        ' entries.
        arrFile &= "Modules\ViewReport\BAOCAO\rptBangKeBaoCaoDoiChieu.rpt;"
        arrFile &= "Modules\ViewReport\BAOCAO\rptBangKeChuyenTienDiDen.rpt;"
        arrFile &= "Modules\ViewReport\BAOCAO\rptBangKQGiaoDich.rpt;"
        arrFile &= "Modules\ViewReport\BAOCAO\rptBCDoiChieuSoLieu.rpt;"
        arrFile &= "Modules\ViewReport\BAOCAO\rptCIGATEWAY_Monitoring.rpt;"
        arrFile &= "Modules\ViewReport\BAOCAO\rptHoanChuyen.rpt;"
        arrFile &= "Modules\ViewReport\BAOCAO\rptInGiayBao.rpt;"
        arrFile &= "Modules\ViewReport\BAOCAO\rptInGiayBao_1.rpt;"
        arrFile &= "Modules\ViewReport\BAOCAO\rptInGiayBao_2.rpt;"
        arrFile &= "Modules\ViewReport\BAOCAO\rptLenhHuy_LenhThanhToan.rpt;"
        arrFile &= "Modules\ViewReport\BAOCAO\rptLetterMsgReply.rpt;"
        arrFile &= "Modules\ViewReport\BAOCAO\rptLetterMsgReply_Approve.rpt;"
        arrFile &= "Modules\ViewReport\BAOCAO\rptLetterMsgReply_Te.rpt;"
        arrFile &= "Modules\ViewReport\BAOCAO\rptTaoLenhTraSoat.rpt;"
        arrFile &= "Modules\ViewReport\BAOCAO\rptThongKeHetHanMatKhau.rpt;"
        arrFile &= "Modules\ViewReport\BAOCAO\rptThongKeKhongSuDungChuongTrinh.rpt;"
        arrFile &= "Modules\ViewReport\BAOCAO\rptThongKeThongTinSuDungChuongTrinh.rpt;"
        arrFile &= "Modules\ViewReport\BAOCAO\rptTraLoiHoanChuyen.rpt;"
        arrFile &= "Modules\ViewReport\BAOCAO\rptUserLog.rpt;"
        arrFile &= "Modules\ViewReport\BAOCAO\test.rpt;"
        arrFile &= "Modules\XacPelroroYeuToKiemTra\TransactionCofirmDefine.aspx;"
        arrFile &= "Modules\XacPelroroYeuToKiemTra\App_LocalResources\TransactionCofirmDefine.aspx.resx;"
        arrFile &= "Modules\XacPelroroYeuToKiemTra\App_LocalResources\TransactionCofirmDefine.aspx.vi-VN.resx;"
        arrFile &= "Modules\XuLyDauNgay\XuLyDauNgay.aspx;"
        arrFile &= "Modules\XuLyDauNgay\App_LocalResources\XuLyDauNgay.aspx.resx;"
        arrFile &= "Modules\XuLyDauNgay\App_LocalResources\XuLyDauNgay.aspx.vi-VN.resx;"
        ' The list ends with two resource files under the Resources folder; the final semicolon
        ' yields the empty piece that the split removes.
        arrFile &= "Resources\en.resources;"
        arrFile &= "Resources\vi.resources;"
        Return arrFile.Split(";".ToCharArray, StringSplitOptions.RemoveEmptyEntries)
    End Function

    'lay file tu thu muc
    Public Function genFileVersion(ByVal sPath As String) As String()
        ' Returns the relative paths of the files under sPath: root files as bare names and deeper
        ' files prefixed with up to three folder names joined by backslashes. Files four or more
        ' folders deep are not listed. Example: sPath holding a.txt and X\Y\b.txt gives a.txt,
        ' then X\Y\b.txt. There is no Try, so a missing sPath or an unreadable folder throws to
        ' the caller, and a tree with no files gives an empty array.
        Dim sFileVersion As String = ""
        Dim DInfo As DirectoryInfo = New DirectoryInfo(sPath)
        Dim FInfo As FileInfo
        Dim DirInfo, DirInfo_, DirInfo__ As DirectoryInfo
        Dim FileInfoC, FileInfoC_, FileInfoC__ As FileInfo
        ' Root files are listed by Name alone, with no folder prefix.
        For Each FInfo In DInfo.GetFiles
            sFileVersion &= FInfo.Name + ";"
        Next
        ' Inside each top folder, its own files come before its subfolders' files, so a parent's
        ' files always precede a child's in the result.
        For Each DirInfo In DInfo.GetDirectories
            For Each FileInfoC In DirInfo.GetFiles
                sFileVersion &= DirInfo.Name + "\" + FileInfoC.Name + ";"
            Next
            If DirInfo.GetDirectories.Length > 0 Then
                For Each DirInfo_ In DirInfo.GetDirectories
                    For Each FileInfoC_ In DirInfo_.GetFiles
                        sFileVersion &= DirInfo.Name + "\" + DirInfo_.Name + "\" + FileInfoC_.Name + ";"
                    Next
                    If DirInfo_.GetDirectories.Length > 0 Then
                        For Each DirInfo__ In DirInfo_.GetDirectories
                            For Each FileInfoC__ In DirInfo__.GetFiles
                                ' Deepest level reached: three folder names plus the file name;
                                ' subfolders of DirInfo__ are not opened.
                                sFileVersion &= DirInfo.Name + "\" + DirInfo_.Name + "\" + DirInfo__.Name + "\" + FileInfoC__.Name + ";"
                            Next
                        Next
                    End If
                Next
            End If
        Next

        Return sFileVersion.Split(";".ToCharArray, StringSplitOptions.RemoveEmptyEntries)
    End Function

#End Region

#Region "Get File Info"
    Public Function genFileInfo(ByVal sPath As String) As String()
        ' Fourteen digits from year down to seconds with no separators, so the text sorts in time
        ' order and holds no comma that would break the row.
        Dim sFormatDateTime As String = "yyyyMMddHHmmss"
        Dim DInfo As DirectoryInfo = New DirectoryInfo(sPath)
        Dim DirInfo, DirInfo_, DirInfo__ As DirectoryInfo
        Dim FileInfoC, FileInfoC_, FileInfoC__, FileInfoC___ As FileInfo
        ' Starts as Nothing and grows by one slot per file through ReDim Preserve. intI is the
        ' index of the last filled slot, so -1 means no file was seen.
        Dim arrString() As String = Nothing
        Dim intI As Integer = -1
        Dim sPathFile As String = ""
        Try
            ' Root files come first. sPathFile adds only a backslash to sPath, so a trailing
            ' backslash on sPath would appear doubled in the path text stored in the row.
            For Each FileInfoC In DInfo.GetFiles
                sPathFile = sPath + "\" + FileInfoC.Name

                intI += 1
                ReDim Preserve arrString(intI)

                ' GetVersionInfo reads the version resource from the file on disk. A file without
                ' one gives a FileVersion of Nothing, which fFormatValue turns into ''.
                Dim myFV1 As FileVersionInfo = FileVersionInfo.GetVersionInfo(sPathFile)

                ' Size and timestamps are wrapped in plain quotes without fFormatValue, so they
                ' carry no N prefix. A quote inside the path or version is doubled by
                ' fFormatValue, which keeps each of those literals closed.
                arrString(intI) = fFormatValue(sPathFile, "String") + "," + fFormatValue(myFV1.FileVersion, "String") + ",'" + FileInfoC.Length.ToString _
                + "','" + FileInfoC.CreationTime.ToString(sFormatDateTime) + "','" + FileInfoC.LastWriteTime.ToString(sFormatDateTime) + "'"
            Next
            ' For each top folder, its own files are added before the files of its subfolders,
            ' matching the order of genFileVersion.
            For Each DirInfo In DInfo.GetDirectories
                For Each FileInfoC_ In DirInfo.GetFiles
                    sPathFile = sPath + "\" + DirInfo.Name + "\" + FileInfoC_.Name

                    intI += 1
                    ReDim Preserve arrString(intI)

                    Dim myFV2 As FileVersionInfo = FileVersionInfo.GetVersionInfo(sPathFile)
                    arrString(intI) = fFormatValue(sPathFile, "String") + "," + fFormatValue(myFV2.FileVersion, "String") + ",'" + FileInfoC_.Length.ToString _
                    + "','" + FileInfoC_.CreationTime.ToString(sFormatDateTime) + "','" + FileInfoC_.LastWriteTime.ToString(sFormatDateTime) + "'"
                Next
                If DirInfo.GetDirectories.Length > 0 Then
                    For Each DirInfo_ In DirInfo.GetDirectories
                        For Each FileInfoC__ In DirInfo_.GetFiles
                            sPathFile = sPath + "\" + DirInfo.Name + "\" + DirInfo_.Name + "\" + FileInfoC__.Name

                            intI += 1
                            ReDim Preserve arrString(intI)

                            Dim myFV3 As FileVersionInfo = FileVersionInfo.GetVersionInfo(sPathFile)
                            arrString(intI) = fFormatValue(sPathFile, "String") + "," + fFormatValue(myFV3.FileVersion, "String") + ",'" + FileInfoC__.Length.ToString _
                            + "','" + FileInfoC__.CreationTime.ToString(sFormatDateTime) + "','" + FileInfoC__.LastWriteTime.ToString(sFormatDateTime) + "'"

                        Next
                        If DirInfo_.GetDirectories.Length > 0 Then
                            ' Third folder level, the deepest scanned; anything below DirInfo__ is
                            ' left out of the result.
                            For Each DirInfo__ In DirInfo_.GetDirectories
                                For Each FileInfoC___ In DirInfo__.GetFiles
                                    sPathFile = sPath + "\" + DirInfo.Name + "\" + DirInfo_.Name + "\" + DirInfo__.Name + "\" + FileInfoC___.Name

                                    intI += 1
                                    ReDim Preserve arrString(intI)

                                    Dim myFV4 As FileVersionInfo = FileVersionInfo.GetVersionInfo(sPathFile)
                                    arrString(intI) = fFormatValue(sPathFile, "String") + "," + fFormatValue(myFV4.FileVersion, "String") + ",'" + FileInfoC___.Length.ToString _
                                    + "','" + FileInfoC___.CreationTime.ToString(sFormatDateTime) + "','" + FileInfoC___.LastWriteTime.ToString(sFormatDateTime) + "'"

                                Next
                            Next
                        End If
                    Next
                End If
            Next
            ' An empty tree returns Nothing rather than an empty array, so callers must test for
            ' Nothing before using the result.
            If intI > -1 Then
                Return arrString
            End If
            Return Nothing

        Catch ex As Exception
            ' Any failure, such as a missing sPath or a file that disappears during the scan,
            ' discards the rows already built and returns Nothing, the same value as an empty
            ' tree.
            Call subWriteLog("UPDATER.genFileInfo", ex.Message)
            Return Nothing
        End Try
    End Function
    ''' <summary>
    ''' Formats each given path into the same five-literal row as genFileInfo and joins the rows
    ''' into one string, ending each row, including the last, with CR LF. The first field is the
    ''' path exactly as passed, while the version is read through FullName, so a relative path is
    ''' resolved against the process's current directory. An empty array gives an empty string. A
    ''' null array or a missing file throws inside the Try and yields Nothing, dropping the rows
    ''' already joined.
    ''' </summary>
    Public Function getFileInfo(ByVal arrFile() As String) As String
        Dim sFormatDateTime As String = "yyyyMMddHHmmss"
        Dim Fi As FileInfo
        Dim sResult As String = ""
        Dim intI As Integer = -1
        Dim sPathFile As String = ""
        Try
            For intI = 0 To arrFile.Length - 1
                ' Constructing FileInfo does not touch the disk; the file is first read by
                ' GetVersionInfo, which throws for a missing file.
                Fi = New FileInfo(arrFile(intI))
                Dim myFV4 As FileVersionInfo = FileVersionInfo.GetVersionInfo(Fi.FullName)
                ' With two paths, the result is row one, CR LF, row two, CR LF, so splitting the
                ' result on CR LF leaves a trailing empty piece.
                sResult += fFormatValue(arrFile(intI), "String") + "," + fFormatValue(myFV4.FileVersion, "String") + ",'" + Fi.Length.ToString _
                + "','" + Fi.CreationTime.ToString(sFormatDateTime) + "','" + Fi.LastWriteTime.ToString(sFormatDateTime) + "'" + vbCrLf
            Next
            Return sResult
        Catch ex As Exception
            Call subWriteLog("UPDATER.getFileInfo", ex.Message)
            Return Nothing
        End Try
    End Function
    ''' <summary>
    ''' Turns a value into SQL-style literal text. With the format String, in any letter case, the
    ''' text is wrapped as N'text' with each single quote doubled, so O'Brien becomes N'O''Brien'.
    ''' An empty value becomes '' without the N prefix. Any other format returns the text unquoted,
    ''' or 0 when it is empty.
    ''' </summary>
    Private Function fFormatValue(ByVal str As Object, Optional ByVal sFormat As String = "String") As String
        Dim sResult As String
        Dim strValue As String
        Dim sstrFormat As String
        Try
            ' Nothing is replaced by an empty string first, so a missing FileVersion follows the
            ' empty-value rules instead of throwing on ToString.
            If str Is Nothing Then
                str = ""
            End If
            strValue = str.ToString

            ' Upper-casing both sides makes the format name case-insensitive, so string and STRING
            ' both select the quoted branch.
            sstrFormat = sFormat.ToUpper
            If sstrFormat = "String".ToUpper Then
                ' Both tests compare against a zero-length string, so only empty text takes this
                ' branch; a single space is still quoted, as N' '.
                If strValue = String.Empty Or strValue = "" Then
                    sResult = "''"
                Else
                    ' Doubling quotes keeps a value such as a path containing an apostrophe from
                    ' ending the literal early.
                    strValue = strValue.Replace("'", "''")
                    sResult = "N'" + strValue + "'"
                End If
            Else
                ' For other formats an empty value becomes 0, so the result is never blank.
                If strValue = String.Empty Or strValue = "" Then
                    sResult = "0"
                Else
                    sResult = strValue
                End If
            End If
        Catch ex As Exception
            Call subWriteLog("clsVersion.fFormatValue", ex.Message)
            ' On an exception the result is Nothing; where the callers here concatenate it into a
            ' row, Nothing adds no text.
            Return Nothing
        End Try
        Return sResult
    End Function
#End Region

End Class
