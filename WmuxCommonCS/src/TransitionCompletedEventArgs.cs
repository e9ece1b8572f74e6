using System;

namespace WmuxCommonCS
{
	/// <summary>
	///     EventArgs used any time an executing transition action for a
	///     "Bound" event completes.
	/// </summary>
	public class TransitionCompletedEventArgs : EventArgs
	{
        private int stateID;
        private int eventID;
        private object actionResult;
        private Exception error;
        private GlobalConsts.eCommunityType m_community;

        /// <summary>
        ///     TransitionCompletedEventArgs ctor.
        /// </summary>
        /// <param name="stateID">state in which transition was executed</param>
        /// <param name="eventID">new event</param>
        /// <param name="actionResult">action's result (void if none)</param>
        /// <param name="error">any error thrown during execution of action</param>
        /// <param name="p_community">community of the transition</param>
        public TransitionCompletedEventArgs(int stateID, int eventID, object actionResult, Exception error, GlobalConsts.eCommunityType p_community)
		{
			this.stateID = stateID;
			this.eventID = eventID;
			this.actionResult = actionResult;
			this.error = error;
            this.m_community = p_community;
		}

		/// <summary>
		///     Current state in which transition was initiated.
		/// </summary>
		public int StateID
		{
			get {return stateID;}
		}

		/// <summary>
		///     Event delivered to state.
		/// </summary>
		public int EventID
		{
			get {return eventID;}
		}

		/// <summary>
		///     result of action, if any.
		/// </summary>
		public object ActionResult
		{
			get {return actionResult;}
		}

		/// <summary>
		///     Any error that occurred during action.
		/// </summary>
		public Exception Error
		{
			get {return error;}
		}

        public GlobalConsts.eCommunityType Community
        {
            get { return m_community; }
        }
	}
}
