/*
 * Supplies the prompt text and keyword list shown at each stage of a sprinkler-placement point
 * prompt. Each IPromptSprinkler implementation returns a fresh MessageKeyword pair for three
 * stages. NoDim1 is the stage before any dimension is shown, Fixing is the stage where a distance
 * can be entered, and NoDim2 follows a fixed distance. SimpleKeywordPrompt is the base set.
 * SidewallKeywordPrompt overrides only its first stage, and RotationKeywordPrompt is a separate
 * set that adds the rotate Left and rotate Right keywords.
 */
namespace Design_Assistant
{

    #region ShootingInterfaceAndClass

    public interface IMessage
    {
        string MessageString { get; }
    }

    public interface IKeyword
    {
        string KeywordString { get;}
    }

    /// <summary>
    /// Pairs one prompt message with its keyword list. The setters are protected, so outside code
    /// can only choose the pair through the constructor.
    /// </summary>
    public class MessageKeyword : IMessage, IKeyword
    {
        public string KeywordString { get; protected set; }

        public string MessageString { get; protected set; }

        public MessageKeyword(string message, string keyword)
        {
            MessageString = message;
            KeywordString = keyword;
        }
    }

    #endregion

    #region KeyWordPromptInterfaceAndClass

    /// <summary>
    /// Each method builds a new pair on every call, so a caller may keep or discard the result
    /// without affecting later prompts.
    /// </summary>
    public interface IPromptSprinkler
    {
        MessageKeyword NoDim1();

        MessageKeyword Fixing();

        MessageKeyword NoDim2();
    }


    public class RotationKeywordPrompt : IPromptSprinkler
    {
        // Write default message and keyword pair
        public MessageKeyword NoDim1()
        {
            string message = "\nInsert Sprinkler or" +
                "[Fix sprinkler position / rotate Left / rotate Right / Create Objects / Align / Show form]:";
            // Keywords are separated by spaces, and each one is the capital letter shown in the
            // bracketed message: F for Fix, O for Create Objects, A for Align and S for Show form.
            string keywords = "F L R O A S";


            return new MessageKeyword(message, keywords);
        }

        public MessageKeyword Fixing()
        {
            string message = "\nInsert Sprinkler or" +
               "[Enter distance]";
            string keywords = "E";

            return new MessageKeyword(message, keywords);
        }

        public MessageKeyword NoDim2()
        {
            string message = "\nInsert Sprinkler or" +
                "[Fix sprinkler position / rotate Left / rotate Right/Create Objects]:";
            string keywords = "F L R O";


            return new MessageKeyword(message, keywords);
        }
    }

    /// <summary>
    /// Overrides only the first stage and adds N for a new baseline; Fixing and NoDim2 are
    /// inherited unchanged, so N is offered only before a dimension is shown.
    /// </summary>
    public class SidewallKeywordPrompt : SimpleKeywordPrompt
    {
        public override MessageKeyword NoDim1()
        {
            string message = "\nInsert Sprinkler or" +
                 "[Fix sprinkler position/New Baseline/create Objects/Align/Show form]";
            string keywords = "F N O A S";


            return new MessageKeyword(message, keywords);
        }
    }
    public class SimpleKeywordPrompt : IPromptSprinkler
    {
        // Write default message and keyword pair
        public virtual MessageKeyword NoDim1()
        {
            string message = "\nInsert Sprinkler or" +
                "[Fix sprinkler position/create Objects /Align/Show form]";
            string keywords = "F O A S";


            return new MessageKeyword(message, keywords);
        }

        public MessageKeyword Fixing()
        {
            string message = "\nInsert Sprinkler or" +
               "[Enter distance]";
            string keywords = "E";

            return new MessageKeyword(message, keywords);
        }

        public MessageKeyword NoDim2()
        {
            string message = "\nInsert Sprinkler or" +
                "[Fix sprinkler position/create Objects]";
            string keywords = "F O";


            return new MessageKeyword(message, keywords);
        }
       
    }

    #endregion
}
