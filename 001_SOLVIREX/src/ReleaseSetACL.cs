/*
 * Declares an empty public class with no fields, methods or state.
 */
using System.Security.Principal;
using System.Resources;
using System.Security.Permissions;

namespace SOLVIREX
{
    public class ReleaseSetACL
    {


    }
}
