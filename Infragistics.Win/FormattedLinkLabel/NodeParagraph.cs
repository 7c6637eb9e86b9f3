namespace Infragistics.Win.FormattedLinkLabel
{
    /// <summary>
    /// Represents a paragraph
    /// </summary>
    internal class NodeParagraph : NodeBlock
    {
        #region Base Class Overrides

        #region XmlElementName

        public override string XmlElementName { get { return NodeParagraph.XML_ELEMENT_NAME; } }
    
        #endregion Base Class Overrides

        #endregion Base Class Overrides

        public const string XML_ELEMENT_NAME = "p";

        #region Methods Not Owned

        protected override void PositionChildNodes(ref PositionElementsInfo info)
        {
            // If there is anything on the current line then finsih the line and create a new line.
            // If there isn't then a new line already exists.
            //
            if (info.currLineInfo.Top > info.layoutRect.Top || info.LineHasContent)
            {
                info.FinishCurrentLine();

                info.InsertEmptyLine();
            }

            base.PositionChildNodes(ref info);
        }
        #endregion Methods Not Owned
    }
}
