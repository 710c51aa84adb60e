' Runs one of four jobs chosen from the command line: restore of a single database file (mode 0),
' backup of a single file (1), restore of a whole data folder (2) or backup of a whole data folder
' (3). MainSub is queued from Shown, parses the star-separated arguments into the form's fields,
' then starts the matching BackgroundWorker. Folder backups pack each subfolder as a nested zip
' inside an outer zip that ends with a check.xml name list, and folder restore checks that list
' before anything in the data folder is touched. After either restore the external updater at
' strUpdateBazePath is run for each company id, and RestoreFileGreska rebuilds a SQLite file in
' place when a plain copy fails. Each worker reports through daljeBackground, and the completed
' handlers either show success or start Timer1, whose tick closes the form.
Imports LZMA
Imports System.IO
Imports System.IO.Compression
Imports System.Text
Imports System.Data.SQLite

Public Class FormaBackup

#Region "Member"


	''' <summary>
	''' Job mode, from 0 to 3; any other value makes MainSub return without starting a worker.
	''' </summary>
	Private _Radnja As Byte
	''' <summary>
	''' Company id from field 3, or -1 when there are no arguments; in a folder backup it picks
	''' which company folder, or with 0 the top level, takes Baza.db and Jezici.sqlite from
	''' strFileIN's folder.
	''' </summary>
	Private IDFirme As Integer
	''' <summary>
	''' Source path; in a folder backup only its directory is used, as the place the substituted
	''' Baza.db and Jezici.sqlite are read from.
	''' </summary>
	Private strFileIN As String
	''' <summary>
	''' Destination path; in backups the text after its last dot, compared as ZIP
	''' case-insensitively, chooses zip output over Kompresor's LZMA.
	''' </summary>
	Private strFileOUT As String
	''' <summary>
	''' True when field 4 is anything but "0"; the updater is then started with the runas verb.
	''' </summary>
	Private UACEnabled As Boolean
	''' <summary>
	''' Field 5, the executable started after a restore; it is left unset when there are no
	''' arguments, and no backup reads it.
	''' </summary>
	Private strUpdateBazePath As String
	''' <summary>
	''' Set once at the end of each DoWork, True on success; early exits that skip both assignments
	''' leave it False, so the completed handlers treat them as failures.
	''' </summary>
	Private daljeBackground as Boolean

#End Region

#Region "Property"
	Public Property Radnja() As Byte
		Get
			Return _Radnja
		End Get
		Set(ByVal value As Byte)
			_Radnja = value
		End Set
	End Property

#End Region

	''' <summary>
	''' Signature used by Shown to queue MainSub on the form's message loop.
	''' </summary>
	Public Delegate Sub MainMethod()

	''' <summary>
	''' Arguments are joined with no separator and each &lt;SPACE&gt; becomes a space, so
	''' "1*C:\A&lt;SPACE&gt;B\x.db*D:\b.7z*5*0*U.exe" becomes "1*C:\A B\x.db*D:\b.7z*5*0*U.exe". The
	''' fields are mode*in*out*id*uac*updater, followed by the extra folders that modes 2 and 3
	''' need.
	''' </summary>
	Public Sub MainSub()

		Dim strBACKUP_RESTORE As String = String.Empty
		Dim strSpojDijelove As New StringBuilder

		For Each strCommandLine As String In My.Application.CommandLineArgs
			If strCommandLine.Length > 0 Then
				strSpojDijelove.Append(strCommandLine.Replace("<SPACE>", " "))
			End If
		Next

		strBACKUP_RESTORE = strSpojDijelove.ToString()

		' With no arguments it becomes a mode 3 backup to a Desktop file whose name carries the
		' time to the minute, so two runs within the same minute target the same name.
		If strBACKUP_RESTORE.Length = 0 Then
			Radnja = 3
			strFileIN = Environment.GetFolderPath(Environment.SpecialFolder.MyDocuments)
			Dim trVreme As String = Format(Now, "dd_MM_yyyy__HH_mm")
			strFileOUT = Environment.GetFolderPath(Environment.SpecialFolder.Desktop) & "\DrabeRauriranje_" & trVreme & ".7z"
			_PodatciDirektorij = Environment.GetFolderPath(Environment.SpecialFolder.CommonApplicationData) & "\Drabera d.o.o.\DrabeRauriranje"
			_SeljenjeDirektorij = Environment.GetFolderPath(Environment.SpecialFolder.InternetCache) & "\DRABERAURIRANJE"
			IDFirme = -1
			' The work folder is created even when there is no data folder to back up.
			If Not Directory.Exists(_SeljenjeDirektorij) Then
				Directory.CreateDirectory(_SeljenjeDirektorij)
			End If

			' With no data folder it returns before any worker starts, so neither completed
			' handler runs and Timer1 is never enabled.
			If Directory.Exists(_PodatciDirektorij) = False Then
				Exit Sub
			End If

			strBACKUP_RESTORE = "3*" & strFileIN & "*" & strFileOUT
		Else
			' The first field is converted implicitly to Byte. Modes 0 and 1 need at least six
			' fields; mode 2 needs seven (index 6 is the data folder); mode 3 needs eight (6 is
			' the work folder, 7 the data folder). Fewer fields throw IndexOutOfRangeException.
			Radnja = strBACKUP_RESTORE.Split("*".ToCharArray)(0)
			Select Case Radnja
				Case 0
					strFileIN = strBACKUP_RESTORE.Split("*".ToCharArray)(1)
					strFileOUT = strBACKUP_RESTORE.Split("*".ToCharArray)(2)
					IDFirme = strBACKUP_RESTORE.Split("*".ToCharArray)(3)
				Case 1
					strFileIN = strBACKUP_RESTORE.Split("*".ToCharArray)(1)
					strFileOUT = strBACKUP_RESTORE.Split("*".ToCharArray)(2)
					IDFirme = strBACKUP_RESTORE.Split("*".ToCharArray)(3)
				Case 2
					strFileIN = strBACKUP_RESTORE.Split("*".ToCharArray)(1)
					strFileOUT = strBACKUP_RESTORE.Split("*".ToCharArray)(2)
					IDFirme = strBACKUP_RESTORE.Split("*".ToCharArray)(3)
					_PodatciDirektorij = strBACKUP_RESTORE.Split("*".ToCharArray)(6)
				Case 3
					strFileIN = strBACKUP_RESTORE.Split("*".ToCharArray)(1)
					strFileOUT = strBACKUP_RESTORE.Split("*".ToCharArray)(2)
					IDFirme = strBACKUP_RESTORE.Split("*".ToCharArray)(3)
					_SeljenjeDirektorij = strBACKUP_RESTORE.Split("*".ToCharArray)(6)
					_PodatciDirektorij = strBACKUP_RESTORE.Split("*".ToCharArray)(7)
			End Select

			' Only the exact text "0" turns runas off; "1", "false" or any other text turns it on.
			If strBACKUP_RESTORE.Split("*".ToCharArray)(4) = "0" Then
				UACEnabled = False
			Else
				UACEnabled = True
			End If

			strUpdateBazePath = strBACKUP_RESTORE.Split("*".ToCharArray)(5)
		End If

		' Mode 2 writes into _PodatciDirektorij rather than strFileOUT, so only the other modes
		' make sure the output's parent folder exists.
		If Radnja <> 2 Then
			If Directory.GetParent(strFileOUT).Exists = False Then
				Directory.GetParent(strFileOUT).Create()
			End If
		End If

		Select Case Radnja
			Case 0
				BackgroundWorkerRestore.RunWorkerAsync()
			Case 1
				BackgroundWorkerBackup.RunWorkerAsync()
			Case 2
				BackgroundWorkerSeljenjeRestore.RunWorkerAsync()
			Case 3
				BackgroundWorkerSeljenjeBackup.RunWorkerAsync()
			Case Else
				Exit Sub
		End Select
	End Sub

#Region "Seljenje"

	''' <summary>
	''' Work folder; its BACKUP_SVE subfolder is deleted and recreated at the start of each folder
	''' backup.
	''' </summary>
	Private _SeljenjeDirektorij As String
	''' <summary>
	''' Data folder whose top-level subfolders and files are packed by mode 3 and overwritten by
	''' mode 2.
	''' </summary>
	Private _PodatciDirektorij As String

	''' <summary>
	''' Packs a folder recursively as zips of zips. Each subfolder becomes &lt;name&gt;.zip in
	''' strRadniDirektorij, filled by a recursive call and added to Storer under its bare name with
	''' the comment "dir". Files are added with the comment "file" and always stored uncompressed,
	''' while nested zips are deflated only when JeZip is set. RaspakirajDirektorij reads this
	''' layout back by the same comments.
	''' </summary>
	Private Function ZapakirajDirektorij(ByVal strDirektorijIn As String, ByVal strRadniDirektorij As String, ByVal Storer As ZipStorer, ByVal JeZip As Boolean, ByVal _JE_TRENUTNA_BAZA_DIREKTORIJ As Boolean) As Boolean

		Dim dirVrati As New DirectoryInfo(strDirektorijIn)
		Dim filVrati As FileInfo
		Dim ziparic As ZipStorer

		For Each Dir As String In Directory.GetDirectories(strDirektorijIn)
			dirVrati = New DirectoryInfo(Dir)
			' The per-folder work directory is reset so it holds only the nested zips from this
			' run.
			If Directory.Exists(strRadniDirektorij & "/" & dirVrati.Name) Then Directory.Delete(strRadniDirektorij & "/" & dirVrati.Name, True)
			Directory.CreateDirectory(strRadniDirektorij & "/" & dirVrati.Name)

			Dim strFileNameIn As String = strRadniDirektorij & "/" & dirVrati.Name & ".zip"
			Dim strFileNameOut As String = dirVrati.Name

			ziparic = ZipStorer.Create(strFileNameIn, "dir")
			ziparic.EncodeUTF8 = True
			' Passes False so the Baza.db and Jezici.sqlite substitution applies only at the first
			' level of the matching company folder.
			ZapakirajDirektorij(Dir, strRadniDirektorij & "/" & dirVrati.Name, ziparic, JeZip, False)
			ziparic.Close()

			If JeZip Then
				Storer.AddFile(ZipStorer.Compression.Deflate, strFileNameIn, strFileNameOut, "dir")
			Else
				Storer.AddFile(ZipStorer.Compression.Store, strFileNameIn, strFileNameOut, "dir")
			End If

		Next

		For Each Fil As String In Directory.GetFiles(strDirektorijIn)
			filVrati = New FileInfo(Fil)
			' In the company folder, these two files are read from strFileIN's folder instead of
			' the data copy; for example, strFileIN "C:\Work\Baza.db" gives "C:\Work/Baza.db".
			If _JE_TRENUTNA_BAZA_DIREKTORIJ = True Then
				If filVrati.Name = "Baza.db" Or filVrati.Name = "Jezici.sqlite" Then
					Storer.AddFile(ZipStorer.Compression.Store, Path.GetDirectoryName(strFileIN) & "/" & filVrati.Name, filVrati.Name, "file")
				Else
					Storer.AddFile(ZipStorer.Compression.Store, Fil, filVrati.Name, "file")
				End If
			Else
				Storer.AddFile(ZipStorer.Compression.Store, Fil, filVrati.Name, "file")
			End If
		Next

	End Function

	''' <summary>
	''' Builds the outer archive: one nested zip per top-level data subfolder, then the top-level
	''' files, then check.xml listing every entry name. A .zip target is written directly with
	''' Deflate. Any other target is first built with Store as BACKUP_SVE\DrabeRauriranje.zip and
	''' then passed through Kompresor.CompressFileLZMA to strFileOUT.
	''' </summary>
	Private Sub BackgroundWorkerSeljenjeBackup_DoWork(ByVal sender As System.Object, ByVal e As System.ComponentModel.DoWorkEventArgs) Handles BackgroundWorkerSeljenjeBackup.DoWork
		Try

			Dim strIDEvi As String = String.Empty

			lbOpis.Text = "Upisujem u datoteku ..."
			Application.DoEvents()

			' Uses the text after the last dot, so "a.b.ZIP" gives "ZIP", and a name with no dot
			' is compared whole.
			Dim strNastavak() As String = strFileOUT.Split(".".ToCharArray)
			Dim _JE_ZIP As Boolean
			If strNastavak(strNastavak.Length - 1).ToUpper = "ZIP" Then
				_JE_ZIP = True
			Else
				_JE_ZIP = False
			End If

			If Directory.Exists(_SeljenjeDirektorij & "\BACKUP_SVE") Then Directory.Delete(_SeljenjeDirektorij & "\BACKUP_SVE", True)
			Directory.CreateDirectory(_SeljenjeDirektorij & "\BACKUP_SVE")

			Dim Storer As ZipStorer

			If _JE_ZIP Then
				Storer = ZipStorer.Create(strFileOUT, "dir")
			Else
				Storer = ZipStorer.Create(_SeljenjeDirektorij & "\BACKUP_SVE\DrabeRauriranje.zip", "dir")
			End If
			Storer.EncodeUTF8 = True

			Dim arrDIRSearch() As String = Directory.GetDirectories(_PodatciDirektorij)
			Dim diVrati As DirectoryInfo
			If arrDIRSearch.Length > 0 Then
				For d = 0 To arrDIRSearch.Length - 1
					diVrati = New DirectoryInfo(arrDIRSearch(d))
					Dim ziparic As ZipStorer = ZipStorer.Create(_SeljenjeDirektorij & "\BACKUP_SVE\" & diVrati.Name & ".zip", "dir")
					ziparic.EncodeUTF8 = True
					' The last argument is True only for the folder whose name equals IDFirme as
					' text; for example, IDFirme 5 matches folder "5".
					ZapakirajDirektorij(arrDIRSearch(d), _SeljenjeDirektorij & "\BACKUP_SVE\" & diVrati.Name, ziparic, _JE_ZIP, (diVrati.Name = IDFirme.ToString))
					ziparic.Close()

					' Names are gathered in the same order their entries are added, because
					' restore compares entry i with name i.
					If strIDEvi.Length = 0 Then
						strIDEvi = diVrati.Name
					Else
						strIDEvi &= "|" & diVrati.Name
					End If

					If _JE_ZIP Then
						Storer.AddFile(ZipStorer.Compression.Deflate, _SeljenjeDirektorij & "\BACKUP_SVE\" & diVrati.Name & ".zip", diVrati.Name, "dir")
					Else
						Storer.AddFile(ZipStorer.Compression.Store, _SeljenjeDirektorij & "\BACKUP_SVE\" & diVrati.Name & ".zip", diVrati.Name, "dir")
					End If
				Next
			End If

			Dim arrFILSearch() As String = Directory.GetFiles(_PodatciDirektorij)
			Dim filVrati As FileInfo
			If arrFILSearch.Length > 0 Then
				For f = 0 To arrFILSearch.Length - 1
					filVrati = New FileInfo(arrFILSearch(f))
					If strIDEvi.Length = 0 Then
						strIDEvi = filVrati.Name
					Else
						strIDEvi &= "|" & filVrati.Name
					End If

					' With IDFirme 0, the top-level Baza.db and Jezici.sqlite are taken from
					' strFileIN's folder, just as a company folder does in ZapakirajDirektorij.
					If IDFirme = 0 Then
						If filVrati.Name = "Baza.db" Or filVrati.Name = "Jezici.sqlite" Then
							If _JE_ZIP Then
								Storer.AddFile(ZipStorer.Compression.Deflate, Path.GetDirectoryName(strFileIN) & "/" & filVrati.Name, filVrati.Name, "file")
							Else
								Storer.AddFile(ZipStorer.Compression.Store, Path.GetDirectoryName(strFileIN) & "/" & filVrati.Name, filVrati.Name, "file")
							End If
						Else
							If _JE_ZIP Then
								Storer.AddFile(ZipStorer.Compression.Deflate, arrFILSearch(f), filVrati.Name, "file")
							Else
								Storer.AddFile(ZipStorer.Compression.Store, arrFILSearch(f), filVrati.Name, "file")
							End If
						End If
					Else
						If _JE_ZIP Then
							Storer.AddFile(ZipStorer.Compression.Deflate, arrFILSearch(f), filVrati.Name, "file")
						Else
							Storer.AddFile(ZipStorer.Compression.Store, arrFILSearch(f), filVrati.Name, "file")
						End If
					End If

				Next
			End If

			' The name list is stored as UTF-32 to match the decoding in restore. It is added
			' last, with the comment "provjera", which is where restore looks for it; for example,
			' folders "1" and "2" plus file "Baza.db" give "1|2|Baza.db".
			Dim mstr As New MemoryStream(Encoding.UTF32.GetBytes(strIDEvi))
			Storer.AddStream(ZipStorer.Compression.Store, "check.xml", mstr, Now, "provjera")

			' Close writes the zip's central directory, which must exist before the LZMA pass
			' reads the file.
			Storer.Close()

			If _JE_ZIP = False Then
				Kompresor.CompressFileLZMA(_SeljenjeDirektorij & "\BACKUP_SVE\DrabeRauriranje.zip", strFileOUT)
			End If
			
			daljeBackground = True
		Catch ex As Exception
			MessageBox.Show(ex.Message, "Greška", MessageBoxButtons.OK, MessageBoxIcon.Error)
			daljeBackground = False
		End Try
	End Sub

	''' <summary>
	''' Gets the archive as Restore.zip in a fixed folder under InternetCache, by copy or by LZMA
	''' decompression. It then checks check.xml, unpacks everything into CURRENT, merges CURRENT
	''' over _PodatciDirektorij and runs the updater once per id. This mode reads and writes that
	''' fixed folder, not _SeljenjeDirektorij.
	''' </summary>
	Private Sub BackgroundWorkerSeljenjeRestore_DoWork(ByVal sender As System.Object, ByVal e As System.ComponentModel.DoWorkEventArgs) Handles BackgroundWorkerSeljenjeRestore.DoWork
		Try
			lbOpis.Text = "Raspakiravam datoteku ..."
			Application.DoEvents()

			Dim strNastavak() As String = strFileIN.Split(".".ToCharArray)

			Dim strIntCache As String = Environment.GetFolderPath(Environment.SpecialFolder.InternetCache)
			If Directory.Exists(strIntCache & "\DRABERAURIRANJE\BACKUP_SVE") Then Directory.Delete(strIntCache & "\DRABERAURIRANJE\BACKUP_SVE", True)
			Directory.CreateDirectory(strIntCache & "\DRABERAURIRANJE\BACKUP_SVE")

			Try
				' Mode 3 writes a .zip target as the zip itself, so it is taken as it is.
				If strNastavak(strNastavak.Length - 1).ToUpper = "ZIP" Then
					File.Copy(strFileIN, strIntCache & "\DRABERAURIRANJE\BACKUP_SVE\Restore.zip")
				Else
					Kompresor.DecompressFileLZMA(strFileIN, strIntCache & "\DRABERAURIRANJE\BACKUP_SVE\Restore.zip")
				End If
			Catch ex As Exception
				MessageBox.Show(ex.Message, "Greška", MessageBoxButtons.OK, MessageBoxIcon.Error)
				' Returning here leaves daljeBackground False, so the completed handler starts
				' Timer1.
				Exit Sub
			End Try

			Dim strProvjeraArhiv() As String

			Dim IsValid As Boolean = True
			' Starts at "0", so the updater always runs at least once, with id 0.
			Dim IDEvi As String = "0"

			If File.Exists(strIntCache & "\DRABERAURIRANJE\BACKUP_SVE\Restore.zip") Then
				Dim Storer As ZipStorer = ZipStorer.Open(strIntCache & "\DRABERAURIRANJE\BACKUP_SVE\Restore.zip", FileAccess.Read)
				Dim List As List(Of ZipStorer.ZipFileEntry) = Storer.ReadCentralDir()
				Dim memStr As New MemoryStream()

				' The last entry must be check.xml with the comment "provjera". An archive with no
				' entries makes this index -1, and the outer catch reports the exception.
				If List(List.Count - 1).Comment = "provjera" AndAlso List(List.Count - 1).FilenameInZip = "check.xml" Then
					Storer.ExtractFile(List(List.Count - 1), memStr)
					strProvjeraArhiv = Encoding.UTF32.GetString(memStr.ToArray()).Split("|".ToCharArray)
					' The number of entries other than check.xml must equal the number of listed
					' names; 3 entries plus check.xml gives Count 4, so 2 must equal Length - 1.
					' Names are then compared after NeHr on both sides, so "Šifre" and "Sifre"
					' count as equal.
					If List.Count - 2 = strProvjeraArhiv.Length - 1 Then
						For strDIR = 0 To List.Count - 2
							If NeHr(List(strDIR).FilenameInZip) <> NeHr(strProvjeraArhiv(strDIR)) Then
								IsValid = False
								Exit For
							End If
						Next
					Else
						IsValid = False
					End If
				Else
					IsValid = False
				End If

				' Nothing in the data folder has been changed before this check, so a rejected
				' archive leaves the old data as it was.
				If IsValid Then
					If Directory.Exists(strIntCache & "\DRABERAURIRANJE\BACKUP_SVE\CURRENT") Then Directory.Delete(strIntCache & "\DRABERAURIRANJE\BACKUP_SVE\CURRENT", True)
					Directory.CreateDirectory(strIntCache & "\DRABERAURIRANJE\BACKUP_SVE\CURRENT")

					Dim strFilePath As String

					For i = 0 To List.Count - 2
						' The name used for "file" entries comes from check.xml, which matched the
						' entry name only after NeHr.
						strFilePath = strProvjeraArhiv(i)

						Select Case List(i).Comment
							Case "dir"
								' ProvjeriPutanju throws when an entry name resolves outside the
								' target folder; the outer catch reports it, and nothing has been
								' copied to the data folder by then.
								ProvjeriPutanju(strIntCache & "\DRABERAURIRANJE\BACKUP_SVE", List(i).FilenameInZip & ".zip")
								ProvjeriPutanju(strIntCache & "\DRABERAURIRANJE\BACKUP_SVE\CURRENT", List(i).FilenameInZip)
								Storer.ExtractFile(List(i), strIntCache & "\DRABERAURIRANJE\BACKUP_SVE\" & List(i).FilenameInZip & ".zip")
								RaspakirajDirektorij(strIntCache & "\DRABERAURIRANJE\BACKUP_SVE\" & List(i).FilenameInZip & ".zip", strIntCache & "\DRABERAURIRANJE\BACKUP_SVE\CURRENT\" & List(i).FilenameInZip)
								File.Delete(strIntCache & "\DRABERAURIRANJE\BACKUP_SVE\" & List(i).FilenameInZip & ".zip")

							Case "file"
								ProvjeriPutanju(strIntCache & "\DRABERAURIRANJE\BACKUP_SVE\CURRENT", strFilePath)
								Storer.ExtractFile(List(i), (strIntCache & "\DRABERAURIRANJE\BACKUP_SVE\CURRENT\" & strFilePath))
						End Select
					Next
				Else
					MsgBox("Datoteka nije ispravna!!!" & vbNewLine & "Stari podatci nisu dirani")
					Storer.Close()
					Exit Sub
				End If

				Storer.Close()
			End If

			' Merges rather than replaces: folders are created when missing and same-name files
			' are overwritten, while data files absent from the archive stay.
			If Directory.Exists(strIntCache & "\DRABERAURIRANJE\BACKUP_SVE\CURRENT") Then

				For Each Dir As String In Directory.GetDirectories(strIntCache & "\DRABERAURIRANJE\BACKUP_SVE\CURRENT")
					Dim dirVrati As New DirectoryInfo(Dir)
					If Directory.Exists(_PodatciDirektorij & "/" & dirVrati.Name) = False Then
						Directory.CreateDirectory(_PodatciDirektorij & "/" & dirVrati.Name)
					End If

					' Only numeric folder names become ids; folders "1", "7" and "Slike" give
					' IDEvi "0|1|7".
					If IsNumeric(dirVrati.Name) Then IDEvi = IDEvi & "|" & dirVrati.Name

					KopirajDirektorij(dirVrati.FullName, _PodatciDirektorij & "/" & dirVrati.Name)
				Next

				For Each Fil As String In Directory.GetFiles(strIntCache & "\DRABERAURIRANJE\BACKUP_SVE\CURRENT")
					Dim filVrati As New FileInfo(Fil)
					Try
						If File.Exists(_PodatciDirektorij & "/" & filVrati.Name) Then
							File.Delete(_PodatciDirektorij & "/" & filVrati.Name)
						End If
						File.Copy(Fil, _PodatciDirektorij & "/" & filVrati.Name)
					Catch ex As Exception
						' A delete or copy failure whose message contains ".db" falls back to
						' rebuilding the target with RestoreFileGreska, and rethrows if that
						' returns False; every other failure is rethrown to the outer catch.
						If ex.Message.Contains(".db") Then
							If Not RestoreFileGreska(Fil, _PodatciDirektorij & "/" & filVrati.Name) Then Throw
						Else
							Throw
						End If
					End Try
				Next

			End If

			lbOpis.Text = "Provjeravam strukturu baze ..."
			Application.DoEvents()
			'Update
			Dim arrID() As String = IDEvi.Split("|".ToCharArray)

			' The updaters run one after another, each with arguments like "UPDATE*0*7", and
			' spaces are written as <SPACE> in the form MainSub decodes. A failure to start is
			' shown, and the loop goes on with the next id.
			For strID As Integer = 0 To arrID.Length - 1
				Dim strArgsUpdate As String = "UPDATE*0*" & arrID(strID)
				Dim UpdateDB As New Process

				Try
					With UpdateDB.StartInfo
						.Arguments = strArgsUpdate.Replace(" ", "<SPACE>")
						.WindowStyle = ProcessWindowStyle.Hidden
						.FileName = strUpdateBazePath
						.UseShellExecute = True
						If UACEnabled Then .Verb = "runas"
					End With

					UpdateDB.Start()
					' Polls HasExited while pumping messages, so the next id is started only after
					' the previous process ends.
					Do
						If UpdateDB.HasExited Then
							Exit Do
						End If
						Application.DoEvents()

					Loop
				Catch ex As Exception
					MessageBox.Show(ex.Message, "Greška", MessageBoxButtons.OK, MessageBoxIcon.Error)
				End Try
			Next

			daljeBackground = True
		Catch ex As Exception
			daljeBackground = False
			MessageBox.Show(ex.Message, "Greška", MessageBoxButtons.OK, MessageBoxIcon.Error)
		End Try

	End Sub

	''' <summary>
	''' Maps the ten Croatian letters č ž ć š đ and their capitals to plain Latin, so "Čačak" gives
	''' "Cacak"; all other characters pass through unchanged.
	''' </summary>
	Public Function NeHr(ByVal strvrati As String) As String
		strvrati = strvrati.Replace("č", "c")
		strvrati = strvrati.Replace("ž", "z")
		strvrati = strvrati.Replace("ć", "c")
		strvrati = strvrati.Replace("š", "s")
		strvrati = strvrati.Replace("đ", "d")

		strvrati = strvrati.Replace("Č", "C")
		strvrati = strvrati.Replace("Ž", "Z")
		strvrati = strvrati.Replace("Ć", "C")
		strvrati = strvrati.Replace("Š", "S")
		strvrati = strvrati.Replace("Đ", "D")

		Return strvrati

	End Function

	''' <summary>
	''' Copies recursively into strdirOut, creating missing subfolders and overwriting same-name
	''' files; files already in the target that are not in the source are kept. A failure mentioning
	''' ".db" gets the same RestoreFileGreska fallback as the top-level copy.
	''' </summary>
	Private Function KopirajDirektorij(ByVal strDirIn As String, ByVal strdirOut As String) As Boolean
		Dim dirKopiraj As DirectoryInfo
		Dim filKopiraj As FileInfo

		For Each Dir As String In Directory.GetDirectories(strDirIn)
			dirKopiraj = New DirectoryInfo(Dir)
			If Directory.Exists(strdirOut & "/" & dirKopiraj.Name) = False Then
				Directory.CreateDirectory(strdirOut & "/" & dirKopiraj.Name)
			End If
			KopirajDirektorij(dirKopiraj.FullName, strdirOut & "/" & dirKopiraj.Name)
		Next

		For Each Fil As String In Directory.GetFiles(strDirIn)
			filKopiraj = New FileInfo(Fil)
			Try
				If File.Exists(strdirOut & "/" & filKopiraj.Name) Then File.Delete(strdirOut & "/" & filKopiraj.Name)
				File.Copy(Fil, strdirOut & "/" & filKopiraj.Name)
			Catch ex As Exception
				If ex.Message.Contains(".db") Then
					If Not RestoreFileGreska(Fil, strdirOut & "/" & filKopiraj.Name) Then Throw
				Else
					Throw
				End If
			End Try
		Next
	End Function

	''' <summary>
	''' Reverses ZapakirajDirektorij. Each "dir" entry is extracted as a temporary &lt;name&gt;.zip,
	''' unpacked recursively into &lt;name&gt;, and the temporary file is then deleted. Each "file"
	''' entry is extracted directly, and entries with any other comment are skipped.
	''' </summary>
	Private Function RaspakirajDirektorij(ByVal strFileIn As String, ByVal strDirektorijOut As String) As Boolean

		' The output folder is emptied first, so each restored subfolder holds only what the
		' archive contains.
		If Directory.Exists(strDirektorijOut) Then Directory.Delete(strDirektorijOut, True)
		Directory.CreateDirectory(strDirektorijOut)

		Dim Storer As ZipStorer = ZipStorer.Open(strFileIn, FileAccess.Read)
		Dim List As List(Of ZipStorer.ZipFileEntry) = Storer.ReadCentralDir()

		For i As Integer = 0 To List.Count - 1

			Select Case List(i).Comment
				Case "dir"
					ProvjeriPutanju(strDirektorijOut, List(i).FilenameInZip & ".zip")
					ProvjeriPutanju(strDirektorijOut, List(i).FilenameInZip)
					Storer.ExtractFile(List(i), strDirektorijOut & "/" & List(i).FilenameInZip & ".zip")
					RaspakirajDirektorij(strDirektorijOut & "/" & List(i).FilenameInZip & ".zip", strDirektorijOut & "/" & List(i).FilenameInZip)
					File.Delete(strDirektorijOut & "/" & List(i).FilenameInZip & ".zip")

				Case "file"
					ProvjeriPutanju(strDirektorijOut, List(i).FilenameInZip)
					Storer.ExtractFile(List(i), strDirektorijOut & "/" & List(i).FilenameInZip)
			End Select
		Next

		Storer.Close()

	End Function

	''' <summary>
	''' Both paths are resolved to full form, and the combined path must begin with the base plus a
	''' trailing separator, compared case-insensitively. With base "C:\T\CURRENT", the name "a\b"
	''' passes, while "..\x" resolves to "C:\T\x" and throws. The added separator also keeps
	''' "C:\T\CURRENTX" from counting as inside the base.
	''' </summary>
	Private Sub ProvjeriPutanju(ByVal strBaza As String, ByVal strIme As String)
		Dim strPunaBaza As String = Path.GetFullPath(strBaza).TrimEnd(Path.DirectorySeparatorChar, Path.AltDirectorySeparatorChar) & Path.DirectorySeparatorChar
		Dim strPuna As String = Path.GetFullPath(Path.Combine(strBaza, strIme))
		If Not strPuna.StartsWith(strPunaBaza, StringComparison.OrdinalIgnoreCase) Then
			Throw New IOException("Neispravan naziv u arhivi: " & strIme)
		End If
	End Sub

#End Region

#Region "Backup"

	''' <summary>
	''' Single-file backup: a .zip target gets a GZip stream from CompressFile, so it holds GZip
	''' data rather than a zip archive, and any other target goes through
	''' Kompresor.CompressFileLZMA.
	''' </summary>
	Private Sub BackgroundWorkerBackup_DoWork(ByVal sender As System.Object, ByVal e As System.ComponentModel.DoWorkEventArgs) Handles BackgroundWorkerBackup.DoWork
		Try
			lbOpis.Text = "Upisujem u datoteku ..."
			Application.DoEvents()

			Dim strNastavak() As String = strFileOUT.Split(".".ToCharArray)
			If strNastavak(strNastavak.Length - 1).ToUpper = "ZIP" Then
				CompressFile(strFileIN, strFileOUT)
			Else
				Kompresor.CompressFileLZMA(strFileIN, strFileOUT)
			End If

			daljeBackground = True
		Catch ex As Exception
			MessageBox.Show(ex.Message, "Greška", MessageBoxButtons.OK, MessageBoxIcon.Error)
			daljeBackground = False
		End Try
	End Sub

	''' <summary>
	''' Shared by both backup workers; on success it shows the message and PromijeniSliku, which
	''' also starts Timer1.
	''' </summary>
	Private Sub BackgroundWorkerBackup_RunWorkerCompleted(ByVal sender As Object, ByVal e As System.ComponentModel.RunWorkerCompletedEventArgs) Handles BackgroundWorkerBackup.RunWorkerCompleted, BackgroundWorkerSeljenjeBackup.RunWorkerCompleted
		If daljeBackground Then
			Try
				lbOpis.Text = "Spremanje podataka je uspješno završeno"
				PromijeniSliku()
				Application.DoEvents()
			Catch ex As Exception

			End Try
		Else
			' On failure Timer1 is started directly, so the form closes on its tick without the
			' success display.
			Timer1.Enabled = True
		End If
	End Sub

	''' <summary>
	''' Single-file restore: the archive is decompressed onto strFileOUT, the rebuild path is taken
	''' if needed, and the updater then runs once with IDFirme. A .zip source is read as GZip by
	''' DecompressFile, matching what CompressFile writes.
	''' </summary>
	Private Sub BackgroundWorkerRestore_DoWork(ByVal sender As System.Object, ByVal e As System.ComponentModel.DoWorkEventArgs) Handles BackgroundWorkerRestore.DoWork
		Try
			Dim GreskaRestore As Boolean = False

			lbOpis.Text = "Raspakiravam datoteku ..."
			Application.DoEvents()

			Dim strNastavak() As String = strFileIN.Split(".".ToCharArray)
			Try
				If strNastavak(strNastavak.Length - 1).ToUpper = "ZIP" Then
					DecompressFile(strFileIN, strFileOUT)
				Else
					Kompresor.DecompressFileLZMA(strFileIN, strFileOUT)
				End If
			Catch ex As Exception
				' Only a failure whose message names Baza.db leads to the rebuild; other
				' decompression errors are reported and the updater does not run.
				If ex.Message.Contains("Baza.db") Then GreskaRestore = True Else Throw
			End Try

			' The archive is unpacked again into a temporary Baza.db under InternetCache, and that
			' copy is merged into the existing target by RestoreFileGreska instead of replacing
			' the file.
			If GreskaRestore Then
				Dim strIntCache As String = Environment.GetFolderPath(Environment.SpecialFolder.InternetCache)
				If Directory.Exists(strIntCache & "\DRABERAURIRANJE") = False Then
					Directory.CreateDirectory(strIntCache & "\DRABERAURIRANJE")
				Else
					If File.Exists(strIntCache & "\DRABERAURIRANJE\Baza.db") Then File.Delete(strIntCache & "\DRABERAURIRANJE\Baza.db")
				End If

				Dim tempBaza As String = strIntCache & "\DRABERAURIRANJE\Baza.db"
				If strNastavak(strNastavak.Length - 1).ToUpper = "ZIP" Then
					DecompressFile(strFileIN, tempBaza)
				Else
					Kompresor.DecompressFileLZMA(strFileIN, tempBaza)
				End If

				' A failed rebuild returns with daljeBackground False, and the updater is not run.
				If Not RestoreFileGreska(tempBaza, strFileOUT) Then Exit Sub

			End If

			lbOpis.Text = "Provjeravam strukturu baze ..."
			Application.DoEvents()
			'Update
			Dim strArgsUpdate As String = "UPDATE*0*" & IDFirme.ToString
			Dim UpdateDB As New Process

			Try
				With UpdateDB.StartInfo
					.Arguments = strArgsUpdate.Replace(" ", "<SPACE>")
					.WindowStyle = ProcessWindowStyle.Hidden
					.FileName = strUpdateBazePath
					.UseShellExecute = True
					If UACEnabled Then .Verb = "runas"
				End With

				' Errors in starting or waiting for the updater are ignored here, so the restore
				' still counts as successful.
				UpdateDB.Start()
				Do
					If UpdateDB.HasExited Then
						Exit Do
					End If
					Application.DoEvents()

				Loop
			Catch ex As Exception

			End Try

			daljeBackground = True
		Catch ex As Exception
			daljeBackground = False
			MessageBox.Show(ex.Message, "Greška", MessageBoxButtons.OK, MessageBoxIcon.Error)
		End Try
	End Sub

	''' <summary>
	''' Rebuilds the database at m_str_file_aut in place from the file at strFilePath, for when the
	''' target file cannot simply be overwritten. The source is attached as BB and all drops and
	''' copies share one transaction, so a failure rolls back, leaves the target as it was, shows
	''' the message and returns False. A VACUUM that fails after the commit also shows the message
	''' and returns False.
	''' </summary>
	Private Function RestoreFileGreska(ByVal strFilePath As String, ByVal m_str_file_aut As String) As Boolean

		' Native SQLite takes paths as they are, so backslashes become slashes as in the other parts.
		Using connection As New SQLiteConnection(("Data Source=" & m_str_file_aut & ";Version=3;New=False;Compress=True;").Replace("\", "/"))
			' This stays Nothing until the transaction begins and again after the commit, so the
			' catch rolls back only an open transaction.
			Dim trans As SQLiteTransaction = Nothing
			Try
				connection.Open()
				' The source path is passed as a parameter; ATTACH accepts an expression for the
				' file name.
				Dim pomCommand As New SQLiteCommand("ATTACH DATABASE @putanja AS BB", connection)
				pomCommand.Parameters.AddWithValue("@putanja", strFilePath.Replace("\", "/"))
				pomCommand.ExecuteNonQuery()
				pomCommand.Parameters.Clear()

				Dim PomTable As New DataTable("Prava")
				PomTable.Columns.Add("naziv", GetType(String))
				PomTable.Columns.Add("sql", GetType(String))
				PomTable.Columns.Add("type", GetType(String))

				' Views are read and dropped first, then triggers, then tables, so no view remains
				' that points at a dropped table.
				pomCommand.CommandText = "SELECT name, sql, type FROM SQLITE_MASTER where type='view'"
				Dim RDR = pomCommand.ExecuteReader()
				While RDR.Read()
					PomTable.Rows.Add(RDR.Item(0), RDR.Item(1), RDR.Item(2))
				End While
				RDR.Close()
				RDR = Nothing

				trans = connection.BeginTransaction

				For i As Integer = 0 To PomTable.Rows.Count - 1
					pomCommand.CommandText = "DROP VIEW " & PomTable.Rows(i).Item("naziv").ToString()
					pomCommand.ExecuteNonQuery()
				Next

				PomTable.Rows.Clear()
				pomCommand.CommandText = "SELECT name, sql, type FROM SQLITE_MASTER where type='trigger'"
				RDR = pomCommand.ExecuteReader()
				While RDR.Read()
					PomTable.Rows.Add(RDR.Item(0), RDR.Item(1), RDR.Item(2))
				End While
				RDR.Close()
				RDR = Nothing

				For i As Integer = 0 To PomTable.Rows.Count - 1
					pomCommand.CommandText = "DROP trigger " & PomTable.Rows(i).Item("naziv").ToString()
					pomCommand.ExecuteNonQuery()
				Next

				PomTable.Rows.Clear()
				' Names containing 'sqlite' or 'XP_PROC' are left out of both the drop and the
				' copy, so such tables in the target keep their current content. Tables are
				' ordered by name length and then by name, so "A", "AB", "B" are handled as "A",
				' "B", "AB".
				pomCommand.CommandText = "SELECT name, sql, type FROM SQLITE_MASTER where INSTR(name, 'sqlite') = 0 AND INSTR(name, 'XP_PROC') = 0 AND type='table' ORDER BY LENGTH(name), name"
				RDR = pomCommand.ExecuteReader()
				While RDR.Read()
					PomTable.Rows.Add(RDR.Item(0), RDR.Item(1), RDR.Item(2))
				End While
				RDR.Close()
				RDR = Nothing

				For i As Integer = 0 To PomTable.Rows.Count - 1
					pomCommand.CommandText = "DROP TABLE " & PomTable.Rows(i).Item("naziv").ToString()
					pomCommand.ExecuteNonQuery()
				Next

				pomCommand.CommandText = "SELECT name, sql, type FROM BB.SQLITE_MASTER where INSTR(name, 'sqlite') = 0 AND INSTR(name, 'XP_PROC') = 0 AND type='table' ORDER BY LENGTH(name), name"
				PomTable.Rows.Clear()
				Dim DR = pomCommand.ExecuteReader()
				While DR.Read()
					PomTable.Rows.Add(DR.Item(0), DR.Item(1), DR.Item(2))
				End While
				DR.Close()
				DR = Nothing

				For i As Integer = 0 To PomTable.Rows.Count - 1
					' Each table is recreated from the source's own CREATE statement and filled
					' with SELECT *, so the column order matches the source.
					pomCommand.CommandText = PomTable.Rows(i).Item("sql").ToString()
					pomCommand.ExecuteNonQuery()
					pomCommand.CommandText = "INSERT INTO " & PomTable.Rows(i).Item("naziv").ToString() & " SELECT * FROM BB." & PomTable.Rows(i).Item("naziv").ToString()
					pomCommand.ExecuteNonQuery()
				Next

				pomCommand.CommandText = "SELECT name, sql, type FROM BB.SQLITE_MASTER where type='trigger'"
				Dim RDRTrigger = pomCommand.ExecuteReader()
				PomTable.Rows.Clear()
				While RDRTrigger.Read()
					PomTable.Rows.Add(RDRTrigger.Item(0), RDRTrigger.Item(1), RDRTrigger.Item(2))
				End While
				RDRTrigger.Close()
				RDRTrigger = Nothing

				' Triggers are created only after all rows are copied, so the INSERT ... SELECT
				' statements do not fire them.
				For i As Integer = 0 To PomTable.Rows.Count - 1
					pomCommand.CommandText = PomTable.Rows(i).Item("sql").ToString()
					pomCommand.ExecuteNonQuery()
				Next

				pomCommand.CommandText = "SELECT name, sql, type FROM BB.SQLITE_MASTER where type='view'"

				PomTable.Rows.Clear()
				Dim RDRView = pomCommand.ExecuteReader()
				While RDRView.Read()
					PomTable.Rows.Add(RDRView.Item(0), RDRView.Item(1), RDRView.Item(2))
				End While
				RDRView.Close()
				RDRView = Nothing

				For i As Integer = 0 To PomTable.Rows.Count - 1
					pomCommand.CommandText = PomTable.Rows(i).Item("sql").ToString()
					pomCommand.ExecuteNonQuery()
				Next

				' All drops and copies are committed together. Clearing trans keeps a later VACUUM
				' failure from trying to roll back a committed transaction.
				trans.Commit()
				trans = Nothing

				' VACUUM runs after the commit because SQLite does not allow it inside a
				' transaction.
				pomCommand.CommandText = "VACUUM"
				pomCommand.ExecuteNonQuery()

				Return True

			Catch ex As Exception
				If trans IsNot Nothing Then trans.Rollback()
				MsgBox(ex.Message)
				Return False
			Finally
				connection.Close()

			End Try

		End Using
	End Function

	''' <summary>
	''' Shared by both restore workers, and does the same as the backup handler but with the import
	''' message.
	''' </summary>
	Private Sub BackgroundWorkerRestore_RunWorkerCompleted(ByVal sender As Object, ByVal e As System.ComponentModel.RunWorkerCompletedEventArgs) Handles BackgroundWorkerRestore.RunWorkerCompleted, BackgroundWorkerSeljenjeRestore.RunWorkerCompleted
		Try
			If daljeBackground Then
				lbOpis.Text = "Uvoz podataka je uspješno završen"
				PromijeniSliku()
				Application.DoEvents()
			Else
				Timer1.Enabled = True
			End If
		Catch ex As Exception

		End Try
	End Sub


	''' <summary>
	''' Reads the whole source into one array and writes it as a single GZip stream. A missing
	''' source throws FileNotFoundException, and an existing destination is deleted first. The array
	''' size comes from CInt of the file length. An empty source gives ReDim(0 To -1), which is an
	''' empty array, and a GZip file with no data.
	''' </summary>
	Public Sub CompressFile(ByVal sourceFile As String, ByVal destinationFile As String)

		' make sure the source file is there
		If File.Exists(sourceFile) = False Then
			Throw New FileNotFoundException()
		End If

		If File.Exists(destinationFile) = True Then
			File.Delete(destinationFile)
		End If

		Dim objBuffer As Byte() = Nothing
		Dim objFileStream As System.IO.FileStream = Nothing
		Dim objDestinationStream As System.IO.FileStream = Nothing
		Dim objCompressedStream As System.IO.Compression.GZipStream = Nothing

		Try
			objFileStream = New System.IO.FileStream(sourceFile, System.IO.FileMode.Open, System.IO.FileAccess.Read, System.IO.FileShare.Read)
			ReDim objBuffer(0 To CInt(objFileStream.Length - 1))
			objFileStream.Read(objBuffer, 0, objBuffer.Length)

			objDestinationStream = New System.IO.FileStream(destinationFile, System.IO.FileMode.OpenOrCreate, System.IO.FileAccess.Write)
			' leaveOpen True keeps the file stream open, so the Finally closes the GZip stream
			' before the file and its trailer is written into the still-open file.
			objCompressedStream = New System.IO.Compression.GZipStream(objDestinationStream, System.IO.Compression.CompressionMode.Compress, True)
			objCompressedStream.Write(objBuffer, 0, objBuffer.Length)

		Catch ex As System.ApplicationException
		Finally
			If Not objFileStream Is Nothing Then
				objFileStream.Close()
			End If
			If Not objCompressedStream Is Nothing Then
				objCompressedStream.Close()
			End If
			If Not objDestinationStream Is Nothing Then
				objDestinationStream.Close()
			End If
		End Try

	End Sub

	''' <summary>
	''' Sizes the buffer from the length stored in the GZip trailer plus 100, decompresses in
	''' 100-byte chunks, and only then replaces the destination. For a 1000-byte original the buffer
	''' holds 1100 bytes; ten reads return 100 bytes each, the eleventh returns 0, and 1000 bytes
	''' are written.
	''' </summary>
	Public Sub DecompressFile(ByVal sourceFile As String, ByVal destinationFile As String)

		' make sure the source file is there
		If File.Exists(sourceFile) = False Then
			Throw New FileNotFoundException()
		End If

		Dim objFileStreamIn As FileStream = Nothing
		Dim objUncompressedStream As GZipStream = Nothing
		Dim objFileStreamOut As FileStream = Nothing
		Dim objBuffer As Byte() = Nothing

		Dim iTotalNumberOfBytesRead As Integer = 0
		Dim iNumberOfBytesRead As Integer = 0

		Try

			objFileStreamIn = New FileStream(sourceFile, FileMode.Open)
			objUncompressedStream = New GZipStream(objFileStreamIn, CompressionMode.Decompress, True)

			' we need to determine somehow the total length of uncompressed data       
			' that's exactly where the uncompressed length (4 bytes) comes into play.
			' we read them now
			Dim buf As Byte() = New Byte(4) {}
			Dim uncompressedLength As Integer
			Dim position As Integer = CInt(objFileStreamIn.Length) - 4
			objFileStreamIn.Position = position
			' read last 4 bytes of the file
			objFileStreamIn.Read(buf, 0, 4)
			objFileStreamIn.Position = 0
			uncompressedLength = BitConverter.ToInt32(buf, 0)
			Array.Resize(objBuffer, uncompressedLength + 100)

			' note that decompression is done in 100 bytes chunks.
			Do
				' The buffer grows whenever it has less than 100 bytes of room left, so a trailer
				' that gives too small a length cannot make the next read overflow it.
				If objBuffer.Length < iTotalNumberOfBytesRead + 100 Then
					System.Array.Resize(objBuffer, iTotalNumberOfBytesRead + 100)
				End If
				' iNumberOfBytesRead and iTotalNumberOfBytesRead grow together, so this offset is
				' always just past the data already read.
				Dim iNumberOfBytesJustRead As Integer = objUncompressedStream.Read(objBuffer, iNumberOfBytesRead, 100)
				If iNumberOfBytesJustRead = 0 Then
					Exit Do
				End If
				iNumberOfBytesRead += iNumberOfBytesJustRead
				iTotalNumberOfBytesRead += iNumberOfBytesJustRead
			Loop

			' The old file goes only once the whole archive is unpacked, so a damaged one leaves it.
			If File.Exists(destinationFile) = True Then
				File.Delete(destinationFile)
			End If
			objFileStreamOut = New FileStream(destinationFile, FileMode.Create)
			objFileStreamOut.Write(objBuffer, 0, iTotalNumberOfBytesRead)
			objFileStreamOut.Flush()
		Catch ex As Exception
			Throw
		Finally
			If Not objFileStreamIn Is Nothing Then
				objFileStreamIn.Close()
			End If
			If Not objUncompressedStream Is Nothing Then
				objUncompressedStream.Close()
			End If
			If Not objFileStreamOut Is Nothing Then
				objFileStreamOut.Close()
			End If
		End Try

	End Sub

#End Region

	''' <summary>
	''' Success display: swaps the image, shows the link that closes the form, and starts Timer1;
	''' the return value is always 1.
	''' </summary>
	Public Function PromijeniSliku() As Byte
		slika.Image = My.Resources.backup1
		LinkLabel1.Visible = True
		Timer1.Enabled = True
		Return 1
	End Function

	''' <summary>
	''' Closes the form on the first tick, whether Timer1 was started by success or by failure.
	''' </summary>
	Private Sub Timer1_Tick(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles Timer1.Tick
		Close()
	End Sub

	''' <summary>
	''' Timer1 is stopped first so a pending tick does not call Close a second time.
	''' </summary>
	Private Sub LinkLabel1_LinkClicked(ByVal sender As System.Object, ByVal e As System.Windows.Forms.LinkLabelLinkClickedEventArgs) Handles LinkLabel1.LinkClicked
		Timer1.Enabled = False
		Close()
	End Sub

	''' <summary>
	''' Lets the DoWork handlers set lbOpis.Text from their worker threads without the cross-thread
	''' check throwing.
	''' </summary>
	Private Sub FormaBackup_Load(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles MyBase.Load
		Control.CheckForIllegalCrossThreadCalls = False
	End Sub

	''' <summary>
	''' When the form is on its own thread, MainSub is queued with BeginInvoke and runs after this
	''' handler returns; the Invoke branch is taken only if Shown runs on another thread.
	''' </summary>
	Private Sub FormaBackup_Shown(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles MyBase.Shown
		Application.DoEvents()

		Try
			If Me.InvokeRequired Then
				Me.Invoke(New MainMethod(AddressOf MainSub))
			Else
				Me.BeginInvoke(New MainMethod(AddressOf MainSub))
			End If
		Catch ex As Exception

		End Try

	End Sub
End Class
