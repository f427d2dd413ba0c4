// DalviNo, used by 009 FormSendFiles, which sends the support files.
// The file compressor: zips a folder into <folder>.zip and, when asked, base64-encodes it into <folder>.zip.b64.
using System;
using System.IO;
using Ionic.Zip;

namespace ZALDETIA.FileCompressor
{
    public class DalviNo
    {
        private readonly string m_sApplicationPath;

        public DalviNo(string applicationPath, object progressCallback)
        {
            m_sApplicationPath = applicationPath;
        }

        /// <summary>
        /// Zips each folder (or file) in Paths into Paths[i] + ".zip", entries named relative to it. With Base64 the archive is
        /// also written base64-encoded as Paths[i] + ".zip.b64" and the .zip removed. Results[i] is 1 for each archive written,
        /// 0 where the source did not exist.
        /// </summary>
        public void Zip(string[] Paths, string ApplicationPath, Source SourceType, bool Base64, bool Chunk, ref int[] Results)
        {
            for (int i = 0; i < Paths.Length; i++)
            {
                string source = Paths[i];
                int result = 0;
                if (Directory.Exists(source) || File.Exists(source))
                {
                    string zipPath = source + ".zip";
                    using (var zip = new Ionic.Zip.ZipFile())
                    {
                        if (Directory.Exists(source))
                            zip.AddDirectory(source, string.Empty);
                        else
                            zip.AddFile(source, string.Empty);
                        zip.Save(zipPath);
                    }
                    if (Base64)
                    {
                        File.WriteAllText(zipPath + ".b64", Convert.ToBase64String(File.ReadAllBytes(zipPath)));
                        File.Delete(zipPath);
                    }
                    result = 1;
                }
                if (Results != null && i < Results.Length)
                    Results[i] = result;
            }
        }
    }
}
