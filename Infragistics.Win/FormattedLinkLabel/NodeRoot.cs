namespace Infragistics.Win.FormattedLinkLabel
{
	/// <summary>
	/// This is the root node of the tree. 
	/// </summary>
	internal class NodeRoot : NodeBlock
	{
        #region Private Vars

        private EditInfo editInfo;

        #endregion Private Vars

        #region Constructor

		public NodeRoot()
		{			
			// Initialize the margins to non-default in order to disable
			// propagating the appearance from the parent roots.
			this.Margins = new Margins( 2, 0, 2, 0, false );
		}

		#endregion

        #region Non-static properties/methods

        #region EditInfo

        /// <summary>
        /// Gets the edit info.
        /// </summary>
        internal EditInfo EditInfo { get { return this.editInfo; } }

        #endregion //EditInfo

        #region InitializeEditInfo

        internal void InitializeEditInfo(EditInfo editInfo)
        {
            this.editInfo = editInfo;
        }

        #endregion //InitializeEditInfo

        #endregion //Non-static properties/methods

		#region Root

		internal override NodeRoot Root
		{
			get
			{
				// The root is its own Root, so walking up the parent chain always ends here.
				return this;
			}
		}
		#endregion //Root
 
		#region Base Class Overrides

			#region XmlElementName

		public override string XmlElementName { get { return NodeRoot.XML_ELEMENT_NAME; } }

			#endregion Base Class Overrides

        #endregion Base Class Overrides

        /// <summary>
        /// The root has no XML element name; this hides the base constant.
        /// </summary>
        public new const string XML_ELEMENT_NAME = null;
    }
}
