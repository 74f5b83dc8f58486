/*
 * Eagerly created singleton that forwards text messages, error codes and message codes to
 * subscribed handlers through three events. A post with no subscribers does nothing. Handlers run
 * synchronously on the posting thread, so those triggered by Login run on whatever thread Login
 * runs on.
 */
namespace CallaVio
{
    public class MessageHandler
    {
        public delegate void MessageReceiver(string msg);
        public delegate void ErrorCodeReceiver(LmsDialogsErrorCodes.LmsDialogErrors errcode);
        public delegate void MessageCodeReceiver(LmsDialogsMessageCodes.LmsDialogMessages msgcode);    
        private static readonly MessageHandler _instance = new MessageHandler();

      
        public static MessageHandler Instance
        {
            get
            {
                return _instance;
            }
        }
	
        private MessageHandler(){}

        public event MessageReceiver MsgReceived;
        public event ErrorCodeReceiver ErrorCodeReceived;
        public event MessageCodeReceiver MessageCodeReceived;

        public void postMessage(string msg)
        {		
            // Copying the event into a local means a handler removed between the null check and
            // the call cannot cause a null invocation.
            MessageReceiver handler = this.MsgReceived;
            if (handler != null)
                handler(msg);
        }
	
        public void postErrorCode(LmsDialogsErrorCodes.LmsDialogErrors errcode)
        {
            ErrorCodeReceiver handler = this.ErrorCodeReceived;
            if (handler != null)
                handler(errcode);		
        }
	
        public void postMessageCode(LmsDialogsMessageCodes.LmsDialogMessages msgcode)
        {		
            MessageCodeReceiver handler = this.MessageCodeReceived;
            if (handler != null)
                handler(msgcode);
        }	
    }
}
