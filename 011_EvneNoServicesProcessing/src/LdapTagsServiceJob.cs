/*
 * Runs every Ldap-type tag through the tag processor, but only when the refreshed AD configuration
 * is valid. All tags share one connection, and each tag is processed in its own transaction. A
 * failing tag is rolled back and logged with its ID, and the remaining tags still run.
 */
using System;
using System.Linq;
using System.Collections.Generic;
using EvneNo.Server.Data;
using EvneNo.Server.Data.ServiceJobs;
using EvneNo.Server.Data.Tags;

namespace EvneNo.Services.Processing
{
    /// <summary>
    /// This service job is used to process both regular and scheduled ldap tags
    /// </summary>
    class LdapTagsServiceJob : IServiceJob
    {
		public void Process(IServiceProcessor processor)
		{
            EvneNo.Config.ADConfiguration.Handler.Refresh();
            if (!EvneNo.Config.ADConfiguration.Current.IsValid)
                return;

            using (DataHelper db = new DataHelper())
			{
                var tagProcessor = new TagProcessor(db);
                IList<IntStringPair> tags = tagProcessor.GetTags(TagType.Ldap);
                foreach (var tag in tags)
                {
                    try
                    {
                        db.BeginTransaction();
                        tagProcessor.ProcessLdapTag(tag.First, tag.Second);
                        db.CommitTransaction();
                        // The stop request is checked only after a tag commits, so a tag that
                        // fails does not end the loop.
                        if (processor.IsStop)
                            break;
                    }
                    catch (Exception e)
                    {
                        db.RollbackTransaction();
                        LogHelper log = LogHelper.CreateGeneralLog();
                        log.Context.Add("Tag ID", tag.First);
                        log.AddExceptionContext(e);
                        log.LogError("Processing exception occurred.");
                    }
                }
            }
		}
    }
}
