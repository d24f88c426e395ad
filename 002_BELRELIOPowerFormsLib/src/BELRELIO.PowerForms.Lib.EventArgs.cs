/*
 * Carries results to event handlers. Each EventArgs class pairs an Error with one payload: a list
 * of attachments, a bool Result, or users and groups.
 */
using System;
using System.Collections.Generic;
using BELRELIO.PowerForms.Core;

namespace BELRELIO.PowerForms.Lib
{
    /// <summary>
    /// Handlers of this delegate receive the attachment form of the results.
    /// </summary>
    public delegate void AttachmentLoadCompletedEventHandler(object sender, AttachmentLoadEventArgs e);

    public class AttachmentLoadEventArgs : EventArgs
    {
        public System.Exception Error { get; set; }
        public List<Attachment> Attachments { get; set; }
    }

    public class BoolEventArgs : EventArgs
    {
        public System.Exception Error { get; set; }
        public bool Result { get; set; }
    }

    public class UsersOrGroupsLoadEventArgs : EventArgs
    {
        public System.Exception Error { get; set; }
        public List<UserOrGroup> UsersOrGroups { get; set; }
    }

    /// <summary>
    /// Receives the text that a URL answered to a post.
    /// </summary>
    public delegate void PostCompletedEventHandler(object sender, string response);
}
