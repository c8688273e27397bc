/*
 * Wraps a System.IO.Compression ZipArchive around a FileStream that the instance owns. OpenOnFile
 * opens the file, chooses read or update mode from the requested access, and turns every opening
 * failure into a wrapped Exception. The instance then lists, looks up, adds and deletes entries by
 * their exact full name, and hands out ZipFileInfo objects that open an entry's stream. In update
 * mode, changes reach the file only when Dispose closes the archive.
 */
using System;
using System.Collections.Generic;
using System.IO;
using System.IO.Compression;

namespace FenreBex
{
    /// <summary>
    /// A zip file opened for reading or for update, as ZipFile, ZipDirectory and UnzipAllFiles use
    /// it: entry names are kept exactly as they were added. Built on System.IO.Compression.
    /// Opening failures are thrown as an Exception whose InnerException is a FileFormatException
    /// (not a zip file), a NotSupportedException, or else with the message
    /// "Error Invoking CZipArchive".
    /// </summary>
    public class CZipArchive : IDisposable
    {
        /// <summary>
        /// AddFile is the only reader of these values; Stored yields no compression whatever the
        /// deflate option.
        /// </summary>
        public enum CompressionMethodEnum
        {
            Stored,
            Deflated
        }

        public enum DeflateOptionEnum
        {
            Normal,
            Maximum,
            Fast,
            SuperFast,
            None
        }

        /// <summary>
        /// One entry of the archive.
        /// </summary>
        public class ZipFileInfo
        {
            /// <summary>
            /// A ZipArchiveEntry is usable only while the archive that created it is open, so a
            /// ZipFileInfo must not outlive its CZipArchive.
            /// </summary>
            private readonly ZipArchiveEntry mobjEntry;

            internal ZipFileInfo(ZipArchiveEntry objEntry)
            {
                mobjEntry = objEntry;
            }

            public string Name
            {
                // This is the full path inside the archive, such as "docs/readme.txt", not only
                // the last part.
                get { return mobjEntry.FullName; }
            }

            /// <summary>
            /// True for a folder entry (its name ends with a path separator).
            /// </summary>
            public bool FolderFlag
            {
                // Both separators are tested because a name keeps whichever separator it was added
                // with.
                get { return mobjEntry.FullName.EndsWith("/") || mobjEntry.FullName.EndsWith("\\"); }
            }

            public Stream GetStream(FileMode enmMode, FileAccess enmAccess)
            {
                // The returned stream can read or write according to the archive's mode, which
                // OpenOnFile set from the access given there.
                return mobjEntry.Open();
            }
        }

        private readonly FileStream mobjFileStream;
        private readonly ZipArchive mobjArchive;

        private CZipArchive(FileStream objFileStream, ZipArchive objArchive)
        {
            mobjFileStream = objFileStream;
            mobjArchive = objArchive;
        }

        public static CZipArchive OpenOnFile(string strPath, FileMode enmMode, FileAccess enmAccess, FileShare enmShare, bool blnStreaming)
        {
            FileStream objFileStream = null;

            try
            {
                objFileStream = new FileStream(strPath, enmMode, enmAccess, enmShare);
                // Only FileAccess.Read opens read-only. Write and ReadWrite both open in Update
                // mode, which needs a stream that can read, write and seek.
                ZipArchiveMode enmZipMode = (enmAccess == FileAccess.Read) ? ZipArchiveMode.Read : ZipArchiveMode.Update;
                // leaveOpen is false, so closing the archive also closes the stream.
                return new CZipArchive(objFileStream, new ZipArchive(objFileStream, enmZipMode, false));
            }
            catch (InvalidDataException objException)
            {
                // The FileStream may already exist when ZipArchive throws. Disposing it frees the
                // file handle, and the null check covers a failure inside the FileStream
                // constructor itself.
                objFileStream?.Dispose();
                throw new Exception("'" + strPath + "' is not a zip file", new FileFormatException(objException.Message));
            }
            catch (NotSupportedException objException)
            {
                objFileStream?.Dispose();
                throw new Exception("'" + strPath + "' cannot be opened as a zip file", objException);
            }
            catch (Exception objException)
            {
                objFileStream?.Dispose();
                // This catch also wraps failures of the FileStream constructor, such as a missing
                // file or a denied share.
                throw new Exception("Error Invoking CZipArchive", objException);
            }
        }

        public IEnumerable<string> FileNames
        {
            get
            {
                // Each call copies the names into a new list, so callers can enumerate the result
                // while entries are added or deleted.
                List<string> lstNames = new List<string>();
                foreach (ZipArchiveEntry objEntry in mobjArchive.Entries)
                {
                    lstNames.Add(objEntry.FullName);
                }
                return lstNames;
            }
        }

        public IEnumerable<ZipFileInfo> Files
        {
            get
            {
                List<ZipFileInfo> lstFiles = new List<ZipFileInfo>();
                foreach (ZipArchiveEntry objEntry in mobjArchive.Entries)
                {
                    lstFiles.Add(new ZipFileInfo(objEntry));
                }
                return lstFiles;
            }
        }

        public ZipFileInfo GetFile(string strName)
        {
            // The lookup finds only an entry whose stored FullName matches strName exactly.
            ZipArchiveEntry objEntry = mobjArchive.GetEntry(strName);
            if (objEntry == null)
            {
                throw new FileNotFoundException("No entry '" + strName + "' in the zip file");
            }
            return new ZipFileInfo(objEntry);
        }

        public ZipFileInfo AddFile(string strName, CompressionMethodEnum enmMethod, DeflateOptionEnum enmOption)
        {
            CompressionLevel enmLevel = CompressionLevel.Optimal;

            // Stored, or the None option, gives NoCompression. Fast and SuperFast give Fastest.
            // Normal and Maximum keep Optimal. For example, Deflated with Maximum yields Optimal.
            if (enmMethod == CompressionMethodEnum.Stored || enmOption == DeflateOptionEnum.None)
            {
                enmLevel = CompressionLevel.NoCompression;
            }
            else if (enmOption == DeflateOptionEnum.Fast || enmOption == DeflateOptionEnum.SuperFast)
            {
                enmLevel = CompressionLevel.Fastest;
            }

            return new ZipFileInfo(mobjArchive.CreateEntry(strName, enmLevel));
        }

        public void DeleteFile(string strName)
        {
            ZipArchiveEntry objEntry = mobjArchive.GetEntry(strName);
            // A name that is not in the archive is ignored, so nothing is thrown.
            if (objEntry != null)
            {
                objEntry.Delete();
            }
        }

        public void Dispose()
        {
            // The archive goes first because in update mode it writes its contents to the stream
            // while closing. The second Dispose only confirms the stream is closed.
            mobjArchive.Dispose();
            mobjFileStream.Dispose();
        }
    }
}
