/*
 * Exposes one static, writable ResourceManager field, null until code assigns it.
 */
using System.Resources;

namespace RaldaDex
{
    internal static class LanguageMgr
    {
        public static ResourceManager ResourceMgr;
    }
}
