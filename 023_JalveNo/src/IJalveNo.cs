/*
 * Contract for fetching a string from a named file, reporting status through a ref int.
 */
using System;

namespace JalveNo
{
    interface IJalveNo
    {
        string GetLicCode(String fileName, ref int error);
    }
}
