/*
 * Defines one executable task. It covers its type and description, a path or URL with parameters,
 * server and database credentials, an email template key, notification text, priority and timeout
 * handling. It can also hold a list of linked task entries. FieldName holds a string constant for
 * each property except Priority and TasksList. Its nested TaskList class names the columns of the
 * task-list rows.
 */
using ServerZeroCore.Global;
using System;
using System.Collections.Generic;
using System.Threading.Tasks;

namespace ServerZeroCore.EntityObjects
{
    #region Task


    public class CLS_Task_Info
    {
        #region
        public class FieldName
        {
            public const string Key = "Key";
            public const string TaskType = "TaskType";
            public const string TaskDescription = "TaskDescription";
            public const string Path = "Path";
            public const string Parameters = "Parameters";
            public const string Server = "Server";
            public const string User = "User";
            public const string Password = "Password";
            public const string DataBase = "DataBase";
            public const string EmailTemplateKey = "EmailTemplateKey";
            public const string Authorization = "Authorization";
            public const string AppId = "AppId";
            public const string Title = "Title";
            public const string Message = "Message";
            public const string Description = "Description";
            public const string BackgroundApp = "BackgroundApp";
            public const string Index = "Index";
            public const string ProjectId = "ProjectId";
            public const string TimeOut = "TimeOut";
            public const string KillOnTimeOut = "KillOnTimeOut";
            public const string RemoteExecution = "RemoteExecution";
            public const string URL = "URL";

            /// <summary>
            /// Names three fields (Key, TaskListKey, TaskKey), while CLS_TaskList_Info itself
            /// exposes only Key and TaskKey.
            /// </summary>
            public class TaskList
            {
                public const string Key = "Key";
                public const string TaskListKey = "TaskListKey";
                public const string TaskKey = "TaskKey";
            }


        }
        #endregion


        #region Logic & Attributes

        public string Key { get; set; }
        /// <summary>
        /// Unassigned, this is the eTipoTarea member with numeric value zero.
        /// </summary>
        public Enumeradores.eTipoTarea TaskType { get; set; }
        public string TaskDescription { get; set; }
        public string Path { get; set; }
        public string Parameters { get; set; }
        public string Server { get; set; }
        public string User { get; set; }
        public string Password { get; set; }
        public string DataBase { get; set; }
        public string EmailTemplateKey { get; set; }
        public string Authorization { get; set; }
        public string AppId { get; set; }
        public string Title { get; set; }
        public string Message { get; set; }
        public string Description { get; set; }
        public bool BackgroundApp { get; set; }
        public int Index { get; set; }
        public int ProjectId { get; set; }
        public int Priority { get; set; }
        /// <summary>
        /// Starts at 0 and is clamped to be non-negative in both accessors, so assigning -30 stores
        /// 0.
        /// </summary>
        private int m_TimeOut = 0;
        public int TimeOut
        {
            get { return m_TimeOut >= 0 ? m_TimeOut : 0; }
            set { m_TimeOut = value < 0 ? 0 : value; }
        }
        /// <summary>
        /// KillOnTimeOut is a separate flag and does not change the TimeOut value.
        /// </summary>
        public bool KillOnTimeOut { get; set; }
        public bool RemoteExecution { get; set; }
        public string URL { get; set; }

        /// <summary>
        /// No initializer, so this is null until a caller assigns a list.
        /// </summary>
        public List<CLS_TaskList_Info> TasksList { get; set; }

        #endregion

        #region Task_List

        /// <summary>
        /// One entry in TasksList, linking its own Key to a TaskKey.
        /// </summary>
        public class CLS_TaskList_Info
        {
            public string Key { get; set; }
            public string TaskKey { get; set; }

        }
        #endregion
    }

    #endregion

}
