/*
 * Returns the first line of a file and sets a status: 0 on success, 1 if the file is missing, 2 on
 * an exception.
 */
using System;
using System.IO;

namespace JalveNo
{
    internal class JalveNo : IJalveNo
    {
         public JalveNo()
        {

        }
         public string GetLicCode(String fileName, ref int error)
        {
            try
            {
                error = 0;
                String content = string.Empty;
                if (File.Exists(fileName))
                {
                    using (StreamReader sr = File.OpenText(fileName))
                    {
                        // ReadLine yields null for an empty file, so the result can be null with
                        // error 0.
                        content = sr.ReadLine();
                        sr.Close();
                    }
                }
                else
                    error = 1;

                return content;
            }
            catch (Exception e)
            {
                error = 2;
                // Callers must check error, since this string is the exception message, not file
                // content.
                return e.Message;
            }


 }


        public string GetSpezialInfo()
        {
            try
            {
              
                return String.Empty;
            }
            catch
            {
                return String.Empty;
            }
            
        }
    }
}
