/*
 * ConvertAbstract only returns true. Its try block does no other work, and the catch just
 * rethrows.
 */
using System;

namespace AbstractPlus.Autoupdate
{
    public class Autoupgrade
    {
        public bool ConvertAbstract()
        {
            try
            {
                return true;
            }
            catch (Exception e)
            {
                throw e;
            }
        }
    }
}
