// Stand-in for the Twitter client library and the service behind it (tile 010): the library is
// not served and the service cannot be reached. It holds only the members the tile calls. Posts
// are kept in TwitterPosts.txt beside this assembly, one a line: ID, time, user name and text,
// separated by tabs. Sign-in is not rebuilt: any name and password are taken.
using System;
using System.Collections.Generic;
using System.Globalization;
using System.IO;
using System.Linq;

namespace Twitterizer.Framework
{
    public class Twitter
    {
        public Twitter(string userName, string password)
        {
            Status = new TwitterStatusMethods(userName);
        }

        public TwitterStatusMethods Status { get; private set; }
    }

    public class TwitterStatusMethods
    {
        private static readonly object fileLock = new object();
        private readonly string userName;

        internal TwitterStatusMethods(string userName)
        {
            this.userName = userName;
        }

        private static string PostsPath
        {
            get { return Path.Combine(Path.GetDirectoryName(typeof(Twitter).Assembly.Location), "TwitterPosts.txt"); }
        }

        private static List<TwitterStatus> ReadPosts()
        {
            List<TwitterStatus> posts = new List<TwitterStatus>();
            if (File.Exists(PostsPath))
            {
                foreach (string line in File.ReadAllLines(PostsPath))
                {
                    string[] fields = line.Split(new[] { '\t' }, 4);
                    if (fields.Length == 4)
                        posts.Add(new TwitterStatus(long.Parse(fields[0], CultureInfo.InvariantCulture),
                            DateTime.Parse(fields[1], CultureInfo.InvariantCulture, DateTimeStyles.RoundtripKind), fields[2], fields[3]));
                }
            }
            return posts;
        }

        /// <summary>
        /// The newest posts first, at most as many as the Count parameter asks for.
        /// </summary>
        public TwitterStatusCollection FriendsTimeline(TwitterParameters parameters)
        {
            lock (fileLock)
            {
                IEnumerable<TwitterStatus> posts = ReadPosts().OrderByDescending(p => p.ID);
                object count;
                if (parameters != null && parameters.TryGetValue(TwitterParameterNames.Count, out count))
                    posts = posts.Take(Convert.ToInt32(count, CultureInfo.InvariantCulture));
                TwitterStatusCollection timeline = new TwitterStatusCollection();
                timeline.AddRange(posts);
                return timeline;
            }
        }

        /// <summary>
        /// Posts the text as the signed-in user, with the next ID and the current time.
        /// </summary>
        public void Update(string text)
        {
            lock (fileLock)
            {
                long id = ReadPosts().Select(p => p.ID).DefaultIfEmpty(0).Max() + 1;
                string line = string.Join("\t", id.ToString(CultureInfo.InvariantCulture),
                    DateTime.Now.ToString("o", CultureInfo.InvariantCulture), userName, text);
                File.AppendAllText(PostsPath, line + Environment.NewLine);
            }
        }
    }

    public class TwitterStatusCollection : List<TwitterStatus>
    {
    }

    public enum TwitterParameterNames
    {
        Count
    }

    public class TwitterParameters : Dictionary<TwitterParameterNames, object>
    {
    }

    public class TwitterStatus
    {
        public TwitterStatus(long id, DateTime created, string userName, string text)
        {
            ID = id;
            Created = created;
            TwitterUser = new TwitterUser(userName);
            Text = text;
        }

        public long ID { get; private set; }
        public DateTime Created { get; private set; }
        public string Text { get; private set; }
        public TwitterUser TwitterUser { get; private set; }
    }

    public class TwitterUser
    {
        public TwitterUser(string userName)
        {
            UserName = userName;
        }

        public string UserName { get; private set; }
    }
}
