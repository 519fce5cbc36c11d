/*
 * Orders FileInfo objects by last write time, oldest first, for non-generic sorts such as
 * Array.Sort.
 */
using System;
using System.IO;

namespace CompareFile {
    public class clsCompareFileInfo : System.Collections.IComparer {
     public int Compare(Object x, Object y) {  
        FileInfo fInfo1 = (FileInfo)x;
        FileInfo fInfo2 = (FileInfo)y;
        return DateTime.Compare(fInfo1.LastWriteTime, fInfo2.LastWriteTime);
     }
    }
}
