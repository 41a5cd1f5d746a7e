/*
 * Computes a file's SHA-256 as lowercase hex from a process path, cleaning the path first. It
 * gives an empty string when the path has no extension, the file is missing, or any exception
 * occurs, and such exceptions are logged unless their message holds a looked-up text.
 * FilePathHasInvalidChars decides whether RemoveChar must strip the characters that
 * Path.GetInvalidPathChars lists.
 */
using System;
using System.IO;
using System.Security.Cryptography;

#nullable disable
namespace WhitelistCloudService
{
  public static class Crypto
  {
    public static string GetSHA256(string processPath)
    {
      try
      {
        if (processPath.Contains(StringLookup.ln("", 6)))
          processPath = processPath.Replace(StringLookup.ln("", 8), "").TrimEnd(' ');
        if (Crypto.FilePathHasInvalidChars(processPath))
          processPath = Crypto.RemoveChar(processPath);
        if (Path.HasExtension(processPath) && File.Exists(processPath))
        {
          using (FileStream input = File.OpenRead(processPath))
          {
            using (SHA256 sha256 = SHA256.Create())
            {
              // BitConverter.ToString gives uppercase byte pairs joined by hyphens, so 32 bytes
              // give 95 characters; the looked-up text is then replaced and the whole is
              // lowercased.
              string hash = BitConverter.ToString(sha256.ComputeHash(new BufferedStream(input))).Replace(StringLookup.ln("", 6), "").ToLower() ?? "";
              if (string.IsNullOrEmpty(hash))
                DeveloperLog.LogError(StringLookup.ln("", 7) + processPath);
              return hash.ToLower();
            }
          }
        }
        else
          return string.Empty;
      }
      catch (Exception ex)
      {
        if (!ex.Message.Contains(StringLookup.ln("", 5)))
          DeveloperLog.LogError(StringLookup.ln("", 4) + ex.Message + StringLookup.ln("", 6) + ex.StackTrace + Environment.NewLine + StringLookup.ln("", 7) + processPath);
        // Every failure, logged or not, ends in the same empty string as a missing file, so
        // callers cannot tell them apart.
        return string.Empty;
      }
    }

    public static bool FilePathHasInvalidChars(string processPath)
    {
      return !string.IsNullOrEmpty(processPath) && processPath.IndexOfAny(Path.GetInvalidPathChars()) >= 0;
    }

    private static string RemoveChar(string path)
    {
      foreach (char ch in Path.GetInvalidPathChars())
        path = path.Replace(Convert.ToString(ch), "");
      if (path.StartsWith(StringLookup.ln("", 1)))
        path = path.Replace(StringLookup.ln("", 6), "");
      if (path.StartsWith(StringLookup.ln("", 6)))
        path = path.Replace(StringLookup.ln("", 7), "");
      return path;
    }
  }
}
