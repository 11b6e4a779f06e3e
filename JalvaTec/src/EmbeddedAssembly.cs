using System;
using System.Collections.Generic;
using System.IO;
using System.Reflection;
using System.Security.Cryptography;

public class EmbeddedAssembly
{

    /// <summary>
    /// This dictionary stores the loaded assemblies by their full names.
    /// </summary>
    static Dictionary<string, Assembly> dic = null;

    public static void Load(string embeddedResource, string fileName)
    {
        if (dic == null)
            dic = new Dictionary<string, Assembly>();

        byte[] ba = null;
        Assembly asm = null;

      

        Assembly curAsm = Assembly.GetExecutingAssembly();
        
        using (Stream stm = curAsm.GetManifestResourceStream(embeddedResource))
        {
            if (stm == null)
                throw new Exception(embeddedResource + " is not found in Embedded Resources.");

            // Either we extract temp folder
            ba = new byte[(int)stm.Length];
            stm.Read(ba, 0, (int)stm.Length);

            try
            {
                asm = Assembly.Load(ba);
                dic.Add(asm.FullName, asm);
                return;
            }
            catch
            {
            }


        }


        bool isExists = false;
        string sTempFilePath = "";

        using (SHA1CryptoServiceProvider sha = new SHA1CryptoServiceProvider())
        {
            string hashString = BitConverter.ToString(sha.ComputeHash(ba)).Replace("-", string.Empty);
            sTempFilePath = Path.GetTempPath() + fileName;

            if (File.Exists(sTempFilePath))
            {
                byte[] tempFileBytes = File.ReadAllBytes(sTempFilePath);
                string tempFileHashString = BitConverter.ToString(sha.ComputeHash(tempFileBytes)).Replace("-", string.Empty);
                if (hashString == tempFileHashString)
                {
                    isExists = true;
                }
                else
                {
                    isExists = false;
                }
            }
            else
            {
                isExists = false;
            }
        }

        // Dosya Temp klasörüne daha önce aynı içerikle yazıldıysa tekrar yazılmaz.
        if (!isExists)
        {
            File.WriteAllBytes(sTempFilePath, ba);
        }


        asm = Assembly.LoadFile(sTempFilePath);
        dic.Add(asm.FullName, asm);


    }

    /// <summary>
    /// Try to load the .dll from the executing assembly.
    /// </summary>
    /// <param name="assemblyFullName"></param>
    /// <returns></returns>
    public static Assembly Get(string assemblyFullName)
    {

        if (dic == null || dic.Count == 0)
            return null;

        // Bu metodun Yüklendiği uygulamadan talep edilen bir DLL var mı diye Loop-Back yapmamak için onu kontrol ediyoruz
        if (dic.ContainsKey(assemblyFullName))
            return dic[assemblyFullName];

        return null;
    }


}
