/*
 * Exposes two operations to COM clients through the _SysCert dispatch interface. One maps a
 * certificate type code to a parameter id and fetches that parameter from CalvoBex.SysServer; the
 * other appends timestamped debug lines to a fixed log file.
 */
using System.Runtime;

namespace GardeLia
{
  /// <summary>
  /// With no generated class interface, COM clients reach these members only through _SysCert.
  /// </summary>
  [System.Runtime.InteropServices.ClassInterface(System.Runtime.InteropServices.ClassInterfaceType.None)]
  [Microsoft.VisualBasic.ComClass(SysCert.ClassId, SysCert.InterfaceId, SysCert.EventsId)]
  [System.Runtime.InteropServices.Guid(SysCert.ClassId)]
  public class SysCert : SysCert._SysCert
  {
    /// <summary>
    /// COM clients bind to these GUIDs, so changing them breaks already-registered callers.
    /// </summary>
    public const string ClassId = "58A6F871-08A0-43e1-8C58-387F37EFA62E";
    public const string InterfaceId = "FC42705F-F96A-43be-B6B3-E9CB37A07F94";
    public const string EventsId = "78619711-235D-4dc2-9497-646C6B3E5D2B";
    public string Sys_GetCertPara(int lCertType)
    {
      // An unmatched type code leaves the id at 0, which is still passed to Sys_GetSysPara.
      int lParaId = 0;
      CalvoBex.SysServer objServer = new CalvoBex.SysServer();
      switch (lCertType)
      {
        case 100:
          lParaId = 987654321;
          break;
        case 101:
          lParaId = 511100001;
          break;
        case 7878:
          lParaId = 500000001;
          break;
      }
      return objServer.Sys_GetSysPara(lParaId, 0, "", "");
    }
    public void G_WriteDebug(string strCaption, string strDebug)
    {
      string strFile = @"c:\SP.sys";
      // Opens in append mode and creates the file if needed, so each call adds one line such as
      // "2024-01-05 09:30:00**Caption: text".
      System.IO.StreamWriter objFile = new System.IO.StreamWriter(strFile, true);
      objFile.WriteLine(Microsoft.VisualBasic
          .Strings.Format(Microsoft.VisualBasic
              .DateAndTime.Now, "yyyy-MM-dd HH:mm:ss")
          + "**"
          + strCaption
          + ": "
          + strDebug);

      objFile.Close();
    }

    [System.Runtime.InteropServices.Guid(SysCert.InterfaceId)]
    public interface _SysCert
    {
      /// <summary>
      /// Late-bound callers use these dispatch ids, so renumbering them breaks those callers.
      /// </summary>
      [System.Runtime.InteropServices.DispId(1)]
      string Sys_GetCertPara(int lCertType);
      [System.Runtime.InteropServices.DispId(2)]
      void G_WriteDebug(string strCaption, string strDebug);
    }
  }
}
