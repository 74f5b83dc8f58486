/*
 * Hands out ImageList indices for file icons, adding one icon per distinct shell type name, and
 * supplies type names, padded size text and extension filters for file listings. An icon lookup
 * asks the shell for a file's info, searches the types cached so far by type name, and only on a
 * new type appends the icon and its SHFILEINFO. Added icons are numbered after the images the
 * small list held at construction, so cache position k maps to image index imageListSize + k.
 * Every icon handle obtained from the shell is destroyed once the lookup ends.
 */
using System;
using System.Collections;
using System.Windows.Forms;
using System.Drawing;
using System.Runtime.InteropServices;

namespace CallaVio
{
    public class FileInfoManager
    {
        private ImageList m_SmallImgList;
        private ImageList m_LargeImgList;
        /// <summary>
        /// Cache of SHFILEINFO records in the same order their icons were appended to the small
        /// list; only szTypeName is read back later.
        /// </summary>
        private ArrayList SmallFileTypes;
        private ArrayList LargeFileTypes;
        private int imageListSize;
        private int nextSmallImageIndex = -1;
        private int nextLargeImageIndex = -1;

        public FileInfoManager(ImageList small_images, ImageList large_images)
        {
            m_SmallImgList = small_images;
            m_LargeImgList = large_images;
            // Both counters start from the small list's initial count, so the large list is
            // expected to begin with the same number of images.
            imageListSize = m_SmallImgList.Images.Count;
            nextSmallImageIndex = imageListSize - 1;
            nextLargeImageIndex = nextSmallImageIndex;

            SmallFileTypes = new ArrayList();
            LargeFileTypes = new ArrayList();
        }

        public int getSmallIconIndByFileName(string fname)
        {
            SHFILEINFO info = getFileTypeInfo(true, fname);
            Icon icon = System.Drawing.Icon.FromHandle(info.hIcon);
            int ret = imageListSize - 1;
            bool isexist = false;
            // Position trace: with 4 preset images and a match at cache position 2, ret goes 3, 4,
            // 5 and the matching pass makes it 6, that is 4 + 2.
            foreach (SHFILEINFO s in SmallFileTypes)
            {
                if (s.szTypeName.Equals(info.szTypeName))
                {
                    isexist = true;
                    ret++;
                    break;
                }
               ret++;
            }

            // New type: its icon becomes the next image, so the cache and the image list grow
            // together and keep the mapping above.
            if (!isexist)
            {
                m_SmallImgList.Images.Add(icon);
                SmallFileTypes.Add(info);
                nextSmallImageIndex++;
                ret = nextSmallImageIndex;
            }
            // The handle is released after its icon has been added, whether or not the type was
            // new.
            ShellInterop.DestroyIcon(info.hIcon);
            return ret;
        }

        public int getLargeIconIndByFileName(string fname)
        {
            SHFILEINFO info = getFileTypeInfo(false, fname);
            Icon icon = System.Drawing.Icon.FromHandle(info.hIcon);
            int ret = imageListSize - 1;
            bool isexist = false;
            // Same search as the small-icon lookup, against the large cache and the large counter.
            foreach (SHFILEINFO s in LargeFileTypes)
            {
                if (s.szTypeName.Equals(info.szTypeName))
                {
                    isexist = true;
                    ret++;
                    break;
                }
                ret++;
            }

            if (!isexist)
            {
                m_LargeImgList.Images.Add(icon);
                LargeFileTypes.Add(info);
                nextLargeImageIndex++;
                ret = nextLargeImageIndex;
            }
            ShellInterop.DestroyIcon(info.hIcon);
            return ret;
        }
        
        /// <summary>
        /// imageIndex indexes the cache directly, so it is a cache position (image index minus the
        /// preset count); an index past the cache throws.
        /// </summary>
        public string getFileTypeDescription(int imageIndex, bool small) 
        {
            if (small)
            {
                return ((SHFILEINFO)SmallFileTypes[imageIndex]).szTypeName;
            }
            else 
            {
                return ((SHFILEINFO)LargeFileTypes[imageIndex]).szTypeName;
            }
        }   


        /// <summary>
        /// Queries the shell with the small-icon request only to read the type name, then frees the
        /// icon it returned.
        /// </summary>
        public string getFileTypeDescription(string fileName)
        {
            SHFILEINFO info = getFileTypeInfo(true, fileName);
            ShellInterop.DestroyIcon(info.hIcon);
            return info.szTypeName;
        }

        public string getFixedFileSize(long fileSize)
        {
            string shortSize = string.Empty;
            string prefix = string.Empty;
            // Integer division truncates first: 1536 bytes gives 1, and anything under 1024 bytes
            // gives 0, which is shown as 1 KB.
            double d = Convert.ToDouble(fileSize / 1024);
            if (d < 1)
            {
                shortSize = "1";
            }
            else
            {
                shortSize = ((decimal)Math.Round(d)).ToString();
            }
            shortSize += " KB";
            // Left-pads to 12 characters so sizes right-align in a column: 5,000,000 bytes gives
            // "4882 KB", 7 characters, so 5 spaces are prepended; longer text is returned
            // unpadded.
            if (shortSize.Length >= 12)
            {
                prefix = string.Empty;
            }
            else 
            {
                int count = 12 - shortSize.Length;
                for (int i = 0; i < count; i++)
                {
                    prefix += ' ';
                }
            }
            return prefix+shortSize;
        }

        /// <summary>
        /// Filter 0 accepts every extension, 1 and 2 test against fixed lists, and any other value
        /// rejects all.
        /// </summary>
        public bool isFilteredFile(int filter, string extension) 
        {
            bool ret = false;
            switch (filter)
            {
                case 0:
                    ret = true;
                    break;
                case 1:
                    // A case-insensitive substring test, so both ".jpg" and "jpg" match.
                    ret = "*.htm;*.html;*.gif;*.jpg;*.jpeg;*.n3p;".ToLowerInvariant().IndexOf(extension.ToLowerInvariant()) > -1;
                    break;
                case 2:
                    ret = "*.rar;*.r00;*.r01;*.r03;*.r04;*.r05;*.r06;*.r07;*.r08;*.r09;*.r10;*.r11;*.r12;*.r13;*.r14;*.r15;*.r16;*.r17;*.r18;*.r19;*.r20;*.r21;*.r22;*.r23;*.r24;*.r25;*.r26;*.r27;*.r28;*.r29;*.r30;*.r31;*.wav;*.mp3;*.swf;*.zip;*.ppt;*.xls;*.doc;*.pdf;*.png;".ToLowerInvariant().IndexOf(extension.ToLowerInvariant()) > -1;
                    break;
            }
            return ret;
        }


        /// <summary>
        /// Both calls differ only in the flag value passed; the caller owns the returned hIcon and
        /// must destroy it.
        /// </summary>
        private SHFILEINFO getFileTypeInfo(bool small, string filename)
        {
            SHFILEINFO SHFileInfo = new SHFILEINFO();
            if (small)
            {
                ShellInterop.SHGetFileInfo(
                        filename,
                        0,
                        ref SHFileInfo,
                        (uint)Marshal.SizeOf(SHFileInfo),
                        1297u);
            }
            else 
            {
                ShellInterop.SHGetFileInfo(
                        filename,
                        0,
                        ref SHFileInfo,
                        (uint)Marshal.SizeOf(SHFileInfo),
                        1296u);
            }
            return SHFileInfo;
        }
    }
}
