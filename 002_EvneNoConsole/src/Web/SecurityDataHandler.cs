/*
 * Returns the full role list and keeps it in the application cache under "Roles" with a one-minute
 * absolute expiry. If loading fails, the error is handled and the result may be null.
 */
using System;
using System.Collections.Generic;
using System.Web;
using EvneNo.Server.Data.Security;

namespace EvneNo.Console.Web
{
    public static class SecurityDataHandler
    {
        #region Roles

        public static List<RoleInfo> GetRolesData()
        {
            var cache = HttpContext.Current.Cache;
            var roles = cache["Roles"] as List<RoleInfo>;
            try
            {
                if (roles == null)
                {
                    roles = MembershipHelper.GetAllRoles();
                    cache.Add("Roles", roles, null, DateTime.Now.AddMinutes(1), System.Web.Caching.Cache.NoSlidingExpiration, System.Web.Caching.CacheItemPriority.Normal, null);
                }
            }
            catch (Exception ex)
            {
                ExceptionHelper.HandleException(ex);
            }
            return roles;
        }

        #endregion
    }
}
