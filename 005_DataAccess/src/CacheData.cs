/*
 * Keeps one configuration object in the ASP.NET application cache, read and written under the same
 * shared key.
 */
using System;
using System.Web;
using System.Web.Caching;

namespace DataAccess
{
	public static class CacheData
	{
		public static Model.ConfigurationValues GetConfigurationData()
		{
			return (Model.ConfigurationValues)System.Web.HttpContext.Current.Cache["LisConfigurationData"];
		}
		
		public static void SaveConfigurationData(Model.ConfigurationValues values)
		{
			// Sliding four-hour expiration: each access restarts the timer, so the entry is
			// dropped only after four idle hours.
			System.Web.HttpContext.Current.Cache.Insert("LisConfigurationData", values, null, Cache.NoAbsoluteExpiration, new TimeSpan(4,0,0));
		}
	}
}
