' Path and file helpers built on kernel32 calls and System.IO. They split paths into folder, file
' and drive parts, test and create files and folders, and produce temporary and copy names, drive
' types and free space. GetDriveName feeds IsDriveReady, DriveType, GetFreeSpace and MakeDirPath.
' ArquivoExiste and PastaExiste both read GetFileAttributes and differ only in how they treat the
' directory bit. Most functions report failure by leaving the default result (Nothing, False or 0)
' through an early Exit Function. CriarNomeArquivoCopia sorts candidate names with
' LogicalComparer.
Imports System.IO

Module modFiles

    Private Const mcstrNomeModulo As String = "modFiles"

    ''' <summary>
    ''' Held as a String so it can be passed to InStr and concatenated. It is ReadOnly rather than
    ''' Const because it comes from a runtime field; on Windows it is the backslash.
    ''' </summary>
    Private ReadOnly mcBarraInv As String = Path.DirectorySeparatorChar
    Private Const mcDoisPontos As String = ":"
    ''' <summary>
    ''' VB string literals have no escapes, so this is literally two backslashes, the prefix of a
    ''' UNC path.
    ''' </summary>
    Private Const mcBarraBarra As String = "\\"

    ''
    '' Win32 APIs
    ''
    Private Declare Function GetFileAttributes Lib "kernel32" _
                                  Alias "GetFileAttributesA" _
                                  (ByVal lpFileName As String) _
                             As Integer
    ''' <summary>
    ''' GetFileAttributes signals failure with all bits set, which reads as -1 in a signed Integer.
    ''' </summary>
    Private Const FAILED As Integer = (-1)
    Private Const MAX_PATH As Integer = 260

    ''
    '' GetFileAttributes flags
    ''
    Private Const FILE_ATTRIBUTE_READONLY As Integer = &H1
    Private Const FILE_ATTRIBUTE_HIDDEN As Integer = &H2
    Private Const FILE_ATTRIBUTE_SYSTEM As Integer = &H4
    ''' <summary>
    ''' Tested with And against the returned attributes to tell folders from files.
    ''' </summary>
    Private Const FILE_ATTRIBUTE_DIRECTORY As Integer = &H10
    Private Const FILE_ATTRIBUTE_ARCHIVE As Integer = &H20
    Private Const FILE_ATTRIBUTE_ENCRYPTED As Integer = &H40
    Private Const FILE_ATTRIBUTE_NORMAL As Integer = &H80
    Private Const FILE_ATTRIBUTE_TEMPORARY As Integer = &H100
    Private Const FILE_ATTRIBUTE_SPARSE_FILE As Integer = &H200
    Private Const FILE_ATTRIBUTE_REPARSE_POINT As Integer = &H400
    Private Const FILE_ATTRIBUTE_COMPRESSED As Integer = &H800
    Private Const FILE_ATTRIBUTE_OFFLINE As Integer = &H1000
    Private Const FILE_ATTRIBUTE_NOT_CONTENT_INDEXED As Integer = &H2000

    ''
    '' Win32 APIs
    ''
    Private Declare Function GetDriveType Lib "kernel32" _
                                 Alias "GetDriveTypeA" _
                                 (ByVal lpRootPathName As String) _
                             As Integer

    ''
    '' GetDriveType flags
    ''
    Private Const DRIVE_UNKNOWN As Short = 0
    Private Const DRIVE_NO_ROOT_DIR As Short = 1
    Private Const DRIVE_REMOVABLE As Short = 2
    Private Const DRIVE_FIXED As Short = 3
    Private Const DRIVE_REMOTE As Short = 4
    Private Const DRIVE_CDROM As Short = 5
    Private Const DRIVE_RAMDISK As Short = 6

    ''' <summary>
    ''' Numbered one below the API codes for the known types, with DRIVE_UNKNOWN and
    ''' DRIVE_NO_ROOT_DIR folded together. DriveType does the translation.
    ''' </summary>
    Friend Enum DriveTypeEnum
        dtUnknownType = 0
        dtRemovable = 1
        dtFixed = 2
        dtRemote = 3
        dtCDRom = 4
        dtRamDisk = 5
    End Enum

    ''
    '' Win32 APIs
    ''
    Private Declare Function GetTempPath Lib "kernel32" _
                                Alias "GetTempPathA" _
                                (ByVal nBufferLength As Integer, _
                                 ByVal lpBuffer As String) _
                            As Integer

    ''' <summary>
    ''' Called with wUnique 0, so the API picks the name and also creates the empty file.
    ''' </summary>
    Private Declare Function GetTempFileName Lib "kernel32" _
                                    Alias "GetTempFileNameA" _
                                    (ByVal lpszPath As String, _
                                     ByVal lpPrefixString As String, _
                                     ByVal wUnique As Integer, _
                                     ByVal lpTempFileName As String) _
                               As Integer

    Private Declare Function GetDiskFreeSpace Lib "kernel32" _
                                   Alias "GetDiskFreeSpaceA" _
                                   (ByVal lpRootPathName As String, _
                                    ByRef lpSectorsPerCluster As Integer, _
                                    ByRef lpBytesPerSector As Integer, _
                                    ByRef lpNumberOfFreeClusters As Integer, _
                                    ByRef lpTotalNumberOfClusters As Integer) _
                              As Integer

    ''
    '' Win32 APIs
    ''
    Private Declare Function GetDiskFreeSpaceEx Lib "kernel32" _
                                   Alias "GetDiskFreeSpaceExA" _
                                    (ByVal lpDirectoryName As String, _
                                     ByRef lpFreeBytesAvailable As Decimal, _
                                     ByRef lpTotalNumberOfBytes As Decimal, _
                                     ByRef lpTotalNumberOfFreeBytes As Decimal) _
                              As Integer

    ''' <summary>
    ''' Returns the folder part with its trailing separator: "C:\a\b.txt" gives "C:\a\", a bare "C:"
    ''' gives "C:\", and "\\srv" gives "\\srv\". A name with neither separator nor colon returns
    ''' Nothing.
    ''' </summary>
    Public Function GetFolderPart(ByRef FileName As String) As String

        Dim intPos As Integer
        Dim bAux As Boolean

        intPos = InStrRev(FileName, mcBarraInv)

        If intPos > 0 Then
            ' A last separator at position 2 under a leading "\\" is only the UNC prefix. The
            ' whole name is then a server and gets a separator appended.
            If intPos = 2 Then
                If Left(FileName, 2) = mcBarraBarra Then
                    bAux = True
                End If
            End If
            If Not bAux Then
                GetFolderPart = Left(FileName, intPos)
            End If
        Else
            If InStr(1, FileName, mcDoisPontos) > 0 Then
                bAux = True
            End If
        End If

        If bAux Then
            GetFolderPart = FileName & mcBarraInv
        End If

    End Function

    ''' <summary>
    ''' Returns what follows the last separator, or the whole name when it has neither separator nor
    ''' colon. "\\srv" and "C:name" return Nothing.
    ''' </summary>
    Public Function GetFilePart(ByRef FileName As String) As String

        Dim lPos As Integer

        lPos = InStrRev(FileName, mcBarraInv)

        If lPos > 0 Then
            If lPos = 2 Then
                If Left(FileName, 2) = mcBarraBarra Then
                    Exit Function
                End If
            End If
            GetFilePart = Mid(FileName, lPos + 1)
        Else
            If InStr(1, FileName, mcDoisPontos) = 0 Then
                GetFilePart = FileName
            End If
        End If

    End Function

    ''' <summary>
    ''' Appends the separator only when it is missing, so an empty path becomes a lone separator.
    ''' </summary>
    Public Function NormalizarPath(ByVal path As String) As String
        If Right(path, 1) <> mcBarraInv Then
            Return path & mcBarraInv
        End If
        Return path
    End Function

    ''--------------------------------------------------------------------------------
    ''
    '' Verifica se o arquivo existe
    ''
    '' Entrada: String com o nome do arquivo (path completo)
    ''
    '' Retorno: True, se arquivo existe
    ''          False, se o arquivo não existe
    ''
    ''--------------------------------------------------------------------------------
    ''
    Public Function ArquivoExiste(ByRef NomeArquivo As String) As Boolean

        Dim dwAttr As Integer

        ' An empty name returns the default False without calling the API.
        If Len(NomeArquivo) = 0 Then
            Exit Function
        End If

        ' A missing path and one that cannot be queried both report FAILED. A folder counts as not
        ' a file. The API gets a copy of the name, since Mono hands string arguments back converted.
        dwAttr = GetFileAttributes((NomeArquivo))

        If dwAttr = FAILED Then
            Exit Function
        End If

        If (dwAttr And FILE_ATTRIBUTE_DIRECTORY) > 0 Then
            Exit Function
        End If

        ArquivoExiste = True

    End Function

    ''' <summary>
    ''' Attributes are cleared first because Kill refuses read-only files. A missing file is a
    ''' no-op, and the result is True either way; errors from Kill are raised, not returned.
    ''' </summary>
    Public Function ExcluirArquivo(ByRef NomeArquivo As String) As Boolean
        If ArquivoExiste(NomeArquivo) Then
            SetAttr(NomeArquivo, vbNormal)
            Kill(NomeArquivo)
        End If

        Return True
    End Function

    ''' <summary>
    ''' Same attribute query as ArquivoExiste, but true only when the directory bit is set. An empty
    ''' name or a failed query gives False.
    ''' </summary>
    Public Function PastaExiste(ByRef NomePasta As String) As Boolean
        Dim dwAttr As Integer

        If Len(NomePasta) = 0 Then
            Exit Function
        End If

        dwAttr = GetFileAttributes((NomePasta))

        If dwAttr = FAILED Then
            Exit Function
        End If

        If (dwAttr And FILE_ATTRIBUTE_DIRECTORY) > 0 Then
            PastaExiste = True
        End If

    End Function

    ''' <summary>
    ''' MkDir creates one level, so a missing parent raises an error here; MakeDirPath builds the
    ''' whole chain. False comes only when MkDir returns and the folder still can't be seen.
    ''' </summary>
    Public Function VerificarPasta(ByRef NomePasta As String) As Boolean
        If Not PastaExiste(NomePasta) Then
            MkDir(NomePasta)

            If Not PastaExiste(NomePasta) Then
                Return False
            End If
        End If

        Return True
    End Function

    ''--------------------------------------------------------------------------------
    ''
    '' Extrai o nome do Drive de um Path
    ''
    '' Entrada: Path a ser verificado
    ''
    '' Retorno: Nome do Drive, isto é, X: ou \\Serv\Etc
    ''
    ''--------------------------------------------------------------------------------
    ''
    Public Function GetDriveName(ByRef Path As String) As String
        ' Returns "X:" for a drive-letter path, checked to be a letter A to Z after UCase, or
        ' "\\server\share" for a UNC path. Anything else, including relative paths, gives Nothing.
        Dim AsciiChar As Short
        Dim intPos1 As Integer
        Dim intPos2 As Integer

        If Len(Path) < 2 Then
            Exit Function
        End If

        ''
        '' Parece um caminho c:\...?
        ''
        If Mid(Path, 2, 1) = mcDoisPontos Then
            AsciiChar = Asc(UCase(Left(Path, 1)))
            If AsciiChar < 65 Or AsciiChar > 90 Then
                Exit Function
            End If
            GetDriveName = Left(Path, 2)
            Exit Function
        ElseIf Left(Path, 2) = mcBarraBarra Then
            ' For "\\srv\share\dir" the first separator after the prefix is at 6 and the next at
            ' 12, so Left(Path, 11) gives "\\srv\share". "\\srv" and "\\srv\" have no share and
            ' return Nothing, as does an empty share between two adjacent separators.
            intPos1 = InStr(3, Path, mcBarraInv)
            If intPos1 = 0 Then
                Exit Function
            End If
            If intPos1 = Len(Path) Then
                Exit Function
            End If
            intPos2 = InStr(intPos1 + 1, Path, mcBarraInv)
            If intPos2 = 0 Then
                ' With no separator after the share, the whole path is the drive name.
                GetDriveName = Path
            ElseIf intPos2 - intPos1 > 1 Then
                GetDriveName = Left(Path, intPos2 - 1)
            End If
        End If
    End Function

    ''--------------------------------------------------------------------------------
    ''
    '' Testa se o drive está pronto.
    '' OBS: Somente se a pessoa pedir é que será testada a disponibilidade da mídia,
    '' ou seja, se o drive estiver vazio, será perguntado em GetDiskPath
    ''
    '' Entrada: Path a ser verificado
    ''
    '' Retorno: True se o drive estiver pronto
    ''          False caso contrario
    ''
    ''--------------------------------------------------------------------------------
    ''
    Public Function IsDriveReady(ByRef Path As String) As Boolean
        ' Reads the attributes of the drive name itself; a failed query means the drive or share
        ' can't be reached.
        Dim DriveName As String
        Dim lAttrib As Integer

        DriveName = GetDriveName(Path)

        If Len(DriveName) = 0 Then
            Exit Function
        End If

        lAttrib = GetFileAttributes(DriveName)

        If lAttrib = FAILED Then
            Exit Function
        End If

        IsDriveReady = True

    End Function

    ''--------------------------------------------------------------------------------
    ''
    '' Extrai o tipo do drive
    ''
    '' Entrada: Path a ser verificado
    ''
    '' Retorno: Tipo do drive
    ''
    ''--------------------------------------------------------------------------------
    ''
    Friend Function DriveType(ByRef Path As String) As DriveTypeEnum
        Dim DriveName As String
        Dim lType As Integer

        DriveName = GetDriveName(Path)

        If Len(DriveName) = 0 Then
            DriveType = DriveTypeEnum.dtUnknownType
            Exit Function
        End If

        ' The trailing separator is added because GetDriveType expects a root directory such as
        ' "C:\". Codes outside the cases below leave the default, dtUnknownType.
        lType = GetDriveType(DriveName & mcBarraInv)

        Select Case lType
            Case DRIVE_UNKNOWN, DRIVE_NO_ROOT_DIR
                DriveType = DriveTypeEnum.dtUnknownType
            Case DRIVE_REMOVABLE
                DriveType = DriveTypeEnum.dtRemovable
            Case DRIVE_FIXED
                DriveType = DriveTypeEnum.dtFixed
            Case DRIVE_REMOTE
                DriveType = DriveTypeEnum.dtRemote
            Case DRIVE_CDROM
                DriveType = DriveTypeEnum.dtCDRom
            Case DRIVE_RAMDISK
                DriveType = DriveTypeEnum.dtRamDisk
        End Select

    End Function


    ''--------------------------------------------------------------------------------
    ''
    '' Retorna o diretório temporário do windows
    ''
    '' Entrada: Nada
    ''
    '' Retorno: Aponta para o subdiretório temporário
    ''
    ''--------------------------------------------------------------------------------
    ''
    Public Function GetTempFolder() As String
        ' The buffer is 520 characters. GetTempPath returns the length copied, or the size it
        ' needs when the buffer is too small. So 0, or any length over the buffer, is treated as
        ' failure and returns Nothing.
        Dim lBytes As Integer
        Dim lLen As Integer
        Dim lTempLen As Integer

        lBytes = 520
        lTempLen = lBytes

        Dim sAux As String = Space(lBytes)


        lLen = GetTempPath(lBytes, sAux)

        If (lLen > 0) And (lLen <= lTempLen) Then
            sAux = Left(sAux, lLen)
        Else
            Exit Function
        End If
        ' Guarantees a trailing separator whatever the API returned.
        GetTempFolder = NormalizarPath(sAux)

    End Function

    ''--------------------------------------------------------------------------------
    ''
    '' Retorna um nome temporário no subdiretório temporário do windows.
    '' O arquivo já é apagado, OBS: ocupa um espaço em disco de 0 bytes.
    ''
    '' Entrada: (Opcional)Prefixo para entrada do arquivo
    ''
    '' Retorno: Aponta para o nome temporário
    ''
    ''--------------------------------------------------------------------------------
    ''
    Public Function CriarNomeArquivoTemp(Optional ByRef Prefixo As String = "QRH") As String
        ' Returns Nothing when no temp folder is found or GetTempFileName returns 0. The API uses
        ' only the first three characters of Prefixo.
        Dim nomeArquivoTemp As String
        Dim lLen As Integer
        Dim lTempLen As Integer
        Dim TempFolder As String
        Dim lNull As Integer

        lTempLen = 520
        TempFolder = GetTempFolder()

        If Len(TempFolder) = 0 Then
            Exit Function
        End If

        nomeArquivoTemp = Space(lTempLen)

        lLen = GetTempFileName(TempFolder, Prefixo, 0, nomeArquivoTemp)

        If lLen Then
            ' The name comes back null-terminated in a space-filled buffer, so it is cut at the
            ' first vbNullChar.
            lNull = InStr(1, nomeArquivoTemp, vbNullChar)
            If lNull > 0 Then
                nomeArquivoTemp = Left(nomeArquivoTemp, lNull - 1)
            End If
        Else
            Exit Function
        End If

        'O arquivo foi criado pela API, vamos apagar
        ExcluirArquivo(nomeArquivoTemp)

        CriarNomeArquivoTemp = nomeArquivoTemp

    End Function

    ''--------------------------------------------------------------------------------
    ''
    '' Retorna o valor livre em disco, em bytes
    ''
    '' Entrada: Path a ser verificado
    ''
    '' Retorno: Espaço livre em Disco, em bytes
    ''
    ''--------------------------------------------------------------------------------
    ''
    Public Function GetFreeSpace(ByVal DirName As String) As Long
        ' Works on the drive name, so any folder on a drive or share reports that volume's space.
        ' Free bytes are free clusters times sectors per cluster times bytes per sector; a failed
        ' call returns 0.
        Dim lLen As Integer
        Dim lSectorsPerCluster As Integer
        Dim lBytesPerSector As Integer
        Dim lNumberOfFreeClusters As Integer
        Dim lTotalNumberOfClusters As Integer

        DirName = GetDriveName(DirName)

        lLen = GetDiskFreeSpace(DirName, _
                                lSectorsPerCluster, _
                                lBytesPerSector, _
                                lNumberOfFreeClusters, _
                                lTotalNumberOfClusters)

        If lLen = 0 Then
            Exit Function
        End If

        ' CLng makes the product 64-bit. 1,000,000 free clusters × 8 sectors × 512 bytes is
        ' 4,096,000,000, beyond the Integer range.
        GetFreeSpace = CLng(lNumberOfFreeClusters) * lSectorsPerCluster * lBytesPerSector

    End Function

    ''--------------------------------------------------------------------------------
    ''
    '' Cria diretórios até que o path completo seja formado
    ''
    '' Entrada: Nome do path a ser criado
    ''
    '' Retorno: True
    ''
    ''--------------------------------------------------------------------------------
    ''
    Public Function MakeDirPath(ByVal DirName As String) As Boolean
        ' Walks each separator of the normalized path and creates each missing prefix in order.
        ' "C:\a\b" becomes "C:\a\b\", whose prefixes "C:", "C:\a" and "C:\a\b" are visited in
        ' turn, with the drive skipped. The result is True in every case; MkDir errors are raised.
        Dim intPos As Integer

        DirName = NormalizarPath(DirName)

        Do
            intPos = InStr(intPos + 1, DirName, mcBarraInv)
            Dim Folder As String = Left(DirName, intPos - 1)
            ' Prefixes no longer than the drive name, such as "C:" or "\\srv\share", or ending in
            ' a colon, are drive parts that can't be created.
            If Len(Folder) > Len(GetDriveName(DirName)) And _
                    Right(Folder, 1) <> mcDoisPontos And _
                    Not PastaExiste(Folder) Then
                MkDir(Folder)
            End If
        Loop Until intPos >= Len(DirName)

        Return True
    End Function

    ''--------------------------------------------------------------------------------
    ''
    '' Retorna um NOME(nao arquivo) no padrao windows (copia 1 x)
    ''
    '' Entrada: nome do arquivo de origem
    ''
    '' Retorno: novo nome do arquivo de copia
    ''
    ''--------------------------------------------------------------------------------
    ''
    Public Function CriarNomeArquivoCopia(ByRef nomeArquivo As String, Optional renomearArquivoOriginal As Boolean = False) As String

        ' Finds the next free copy name of the form "name (n).ext" in the file's folder, searching
        ' the current folder when the name has none.
        Dim pasta As String = Path.GetDirectoryName(nomeArquivo)
        Dim extensao As String = Path.GetExtension(nomeArquivo)

        Dim nome As String = Path.GetFileNameWithoutExtension(nomeArquivo)
        ' The {0} placeholder takes "*" for the directory search and the copy number for the
        ' result.
        nome = nome & " ({0})" & extensao

        ' Procurar por arquivos com o tal nome
        Dim arquivos() As String = Directory.GetFiles(If(pasta = "", ".", pasta), String.Format(nome, "*"))

        Dim num As Integer

        ' With no numbered copy yet, numbering starts at 1 once the original is known to exist.
        If arquivos.Length = 0 Then
            ' se não houver arquivos com o nome original, significa
            ' que não precisa ser renomeado
            If Not File.Exists(nomeArquivo) Then
                Return nomeArquivo
            End If

            num = 1
            ' Renaming the original to "name (1).ext" makes the new name "name (2).ext". Without
            ' it, the original stays and the new name gets (1).
            If renomearArquivoOriginal Then
                Dim arquivoRenomeadoOriginal As String = String.Format(nome, num.ToString)
                Dim arquivoRenomeadoPath As String = Path.Combine(pasta, arquivoRenomeadoOriginal)
                File.Move(nomeArquivo, arquivoRenomeadoPath)
                num += 1
            End If
        Else
            ' Fazer sort natural
            Array.Sort(arquivos, New LogicalComparer)
            ' O número da cópia fica entre os parênteses do nome, antes da extensão
            Dim ultimoArquivo As String = arquivos.Last
            ultimoArquivo = Path.GetFileNameWithoutExtension(ultimoArquivo)
            Dim posParenteseAbre As Integer = ultimoArquivo.LastIndexOf("("c)
            ' Val reads the digits after the last "(" and stops at ")". With "rel (2).txt" and
            ' "rel (10).txt", natural order puts (10) last and gives 11, where ordinal order would
            ' put (2) last and give 3. Numbering continues from the highest copy, so gaps are not
            ' reused.
            num = CInt((Val(ultimoArquivo.Substring(posParenteseAbre + 1)) + 1))

        End If

        Dim nomeArquivoRenomeado As String = String.Format(nome, num.ToString)

        ' Path.Combine with an empty folder leaves the bare file name.
        Return Path.Combine(pasta, nomeArquivoRenomeado)
    End Function

End Module
''' <summary>
''' Orders strings by comparing runs of digits by numeric value, so "a (2)" sorts before "a (10)".
''' </summary>
Class LogicalComparer
    Implements IComparer(Of String)

    ''' <summary>
    ''' Declared Unicode so both strings marshal as UTF-16, matching the W entry point.
    ''' </summary>
    Public Declare Unicode Function StrCmpLogicalW Lib "shlwapi.dll" ( _
    ByVal s1 As String, _
    ByVal s2 As String) As Integer


    ''' <summary>
    ''' Returns the API's negative, zero or positive result unchanged.
    ''' </summary>
    Public Function Compare(ByVal x As String, _
    ByVal y As String) As Integer Implements _
    System.Collections.Generic.IComparer(Of String).Compare
        Return StrCmpLogicalW(x, y)
    End Function


End Class
