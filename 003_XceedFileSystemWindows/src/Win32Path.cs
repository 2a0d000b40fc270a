using System;
using System.Collections.Generic;
using System.Security.Permissions;

namespace Xceed.FileSystem.Windows
{
  internal static class Win32Path
  {
    private static readonly string LongPathPrefix = @"\\?\";
    private static readonly string LongUncPathPrefix = @"\\?\UNC\";

    // Directory separators must always match those of System.IO.Path
    public static readonly char AltDirectorySeparatorChar = System.IO.Path.AltDirectorySeparatorChar;
    public static readonly char DirectorySeparatorChar = System.IO.Path.DirectorySeparatorChar;

    internal static readonly List<char> InvalidFileChars = new List<char>(System.IO.Path.GetInvalidFileNameChars());

    /// <summary>
    /// Trims the input, expands it natively and strips any long-path prefix, then rejects relative
    /// leftovers and invalid characters.
    /// </summary>
    public static string GetFullPath(string path)
    {
      if (path == null)
        throw new ArgumentNullException("path");

      path = path.Trim();

      string fullPath = Win32FileApi.GetFullPathName(path);
      
      // This action is required in order to prevent recursive calls to GetFullPathName 
      // when the path exceed MAX_PATH (and is not in UNC with prefix format)
      // If the path have is an UNC format and exceed the MAX_PATH and is not using the long path syntax
      // the GetFullPathName would raise an exception.
      // The remedy is the User remove the long path prefix of the string or try to pass a full path instead
      fullPath = TrimLongPathPrefixes(fullPath);

      // A remaining ".\" means the expansion was not complete, so the path is refused rather than
      // guessed at.
      if (fullPath.Contains(@".\"))
        throw new NotSupportedException("The given path's format is not supported");

      CheckInvalidPathChars(fullPath, false);
      return fullPath;
    }

    public static string GetLongPath(string path)
    {
      string fullPath = GetFullPath(path);

      // A leading pair of separators marks a UNC path; "\\server\share" becomes
      // "\\?\UNC\server\share" by dropping that pair, as the prefix ends with a separator.
      bool isUncPath = fullPath.Length >= 2 && IsDirSeparator(fullPath[0]) && IsDirSeparator(fullPath[1]);
      if (isUncPath == false)
      {
        return LongPathPrefix + fullPath;
      }

      return LongUncPathPrefix + fullPath.Substring(2);
    }

    public static string GetFileName(string path)
    {
      return System.IO.Path.GetFileName(path);
    }

    public static bool IsPathRooted(string path)
    {
      return GetPathRootInternal(path, false).Length > 0;
    }

    public static string GetPathRoot(string path)
    {
      return GetPathRootInternal(path, false);
    }

    public static string Combine(string path1, string path2)
    {
      return System.IO.Path.Combine(path1, path2);
    }

    public static string GetDirectoryName(string path)
    {
      if (path == null)
        return null;

      // GetDirectoryName trims trailing separators, so "C:\a\b.txt" gives "C:\a" and a bare "C:\"
      // gives "C:".
      string vFilenamePart = System.IO.Path.GetFileName(path);
      string vDirectoryPart = path.Substring(0, path.Length - vFilenamePart.Length);
      return vDirectoryPart.TrimEnd(new []{'\\', '/'});
    }

    // Internals
    private static string GetPathRootInternal(string path, bool checkForInvalidChars)
    {
      // Since GetPathRoot only care about the root, the given path do not need to be a legal path
      string currentPath = CheckInvalidPrefixes(path);
     
      bool isUncPath = false;

      int vRootLength = 0;
      // Check the first directory separator, if any, for \\, this marks the root of a UNC path
      if ((currentPath.Length > 0) && IsDirSeparator(currentPath[0]))
      {
        vRootLength = 1;
        if ((currentPath.Length > 1) && IsDirSeparator(currentPath[1]))
        {
          // Skip the first 2 characters, the UNC path format is like \\host-name\share-name\
          int nextSeparatorIndex = GetNextSeparatorIndex(currentPath, vRootLength + 1);
          // Check if the the file entry string is an actual UNC path else is
          // a relative path using Directory info
          if ((nextSeparatorIndex - vRootLength) < 2)
          {
            throw new ArgumentException("UNC path should have the follow format \\\\server\\share");
          }

          vRootLength = nextSeparatorIndex;
          int lastSeparatorIndex = GetNextSeparatorIndex(currentPath, vRootLength + 1);
          if ((lastSeparatorIndex - vRootLength) < 2)
          {
            throw new ArgumentException("UNC path should have the follow format \\\\server\\share");
          }

          vRootLength = lastSeparatorIndex;
          isUncPath = true;
        }
      }
      else if ((currentPath.Length > 1) && (char.IsLetter(currentPath, 0)) && (currentPath[1] == ':'))
      {
        vRootLength = 2;
        if (currentPath.Length > 2 && IsDirSeparator(currentPath[2]))
        {
          vRootLength = 3;
        }
      }

      // It's fine to keep directory separators since the caller of this internal use this information to CheckInvalidPathChars in some special case
      string root = currentPath.Substring(0, vRootLength);

      if (checkForInvalidChars)
      {
        if (isUncPath)
        {
          /* Remove the '\\' at the beginning of the string. CheckInvalidPathChars will 
           * assume that the given path contain the firstletter or the root. e.g.: "\\host\" is not a valid root for the method.
           */
          CheckInvalidPathChars(root.Substring(2), true);
        }
      }

      // The root length is measured on the prefix-free path and then mapped back onto the
      // original, so a long-path prefix is kept in the result.
      return path.Substring(0, path.Length - currentPath.Length + vRootLength);
    }

    private static string CheckInvalidPrefixes(string path)
    {
      // Testing is simply done against a copy of the string 
      // since we only care about the '/' or '\'
      string inspectedPath = path.Replace('/', '\\');
      // A doubled separator anywhere past the start is refused; at index 0 it is the UNC marker.
      if (inspectedPath.LastIndexOf(@"\\") > 0)
      {
        throw new ArgumentException("Invalid path format", "path");
      }

      // Check for device namespace
      if (inspectedPath.StartsWith(@"\\.\"))
      {
        throw new NotSupportedException("Device namespace not supported");
      }


      // Anything is valid unless it references the device namespace 
      string fullPath = TrimLongPathPrefixes(inspectedPath);
      // Only the prefix length is taken from the normalised copy, so the original separators of
      // the path are kept; a long UNC prefix gives back the leading pair it stands for.
      int delta = path.Length - fullPath.Length;
      return inspectedPath.StartsWith(LongUncPathPrefix) ? @"\\" + path.Substring(delta + 2) : path.Substring(delta);
    }

    private static void CheckInvalidPathChars(string path, bool rootRemoved)
    {
      // Root has to be removed from the path since
      // this only check for directory entries
      // However, this will only remove the first occurrence of the
      // root (e.g.: C:\CDrive) but even if this will be the only one valid 
      // at that point
      if (rootRemoved == false)
      {
        // Checking the root here also checks the UNC server and share names through the recursive
        // call.
        path = path.Substring(GetPathRootInternal(path, true).Length);
        // Not root i.e "C:" or "D:" and other occurrence will be removed
        if (path.Length > 0 && IsDirSeparator(path[0]))
        {
          path = path.Substring(1);
        }
      }
      
      // Path must be clean at that point
      // Check for all occurrences of "//" and "\\" and "\" / "/"
      int index = 0;
      while (index < path.Length)
      {
        int nextSepIndex = GetNextSeparatorIndex(path, index);
        int nextSepDelta = nextSepIndex - index;
        // An empty segment means two separators in a row or a leading separator after the root.
        if (nextSepDelta == 0)
        {
          // We are sure that no backslash or directory separator will follow
          throw new ArgumentException("Invalid path format");
        }
        string directoryEntry = path.Substring(index, nextSepDelta);
        CheckInvalidFileChar(directoryEntry);
        index = nextSepIndex + 1;
      }
    }

    private static void CheckInvalidFileChar(string fileName)
    {
      // Check directory entries
      foreach (char currentChar in fileName)
      {
        if (InvalidFileChars.Contains(currentChar))
          throw new NotSupportedException("path contain invalid chars");
      }
    }

    private static string TrimLongPathPrefixes(string path)
    {
      // Test UNC long prefix first
      if (path.StartsWith(LongUncPathPrefix))
      {
        // Turns "\\?\UNC\server\share" back into "\\server\share".
        path = @"\\" + path.Substring(LongUncPathPrefix.Length);
      }
      else if (path.StartsWith(LongPathPrefix))
      {
        path = path.Substring(LongPathPrefix.Length);
      }
      return path;
    }

    private static int GetNextSeparatorIndex(string path, int startIndex)
    {
      // Returns path.Length when no separator follows, so callers can treat the end of the string
      // as the last separator.
      while ((startIndex < path.Length) && (IsDirSeparator(path[startIndex]) == false))
      {
        startIndex++;
      }
      return startIndex;
    }

    private static bool IsDirSeparator(char c)
    {
      return (c == '\\' || c == '/');
    }
  }
}
