/*
 * Wraps a web service's JSON API for accounts, classes and lessons as blocking methods: each
 * builds a relative URI from Constants, sends it through HttpRequest, and parses the reply with
 * Json.NET into a response object. Login derives authorizationKey and, when exactly one profile
 * comes back, sets userProfile. Later requests send that key as a header, and the upload, download
 * and class methods read userProfile.id for local folders or request bodies, so a successful Login
 * must come first. Files move in two phases: the server first lists a blob URI per file name,
 * WebClient transfers the bytes, and a second request reports completion. Lesson creation instead
 * posts a multipart form on a background thread that reports progress through an event, and the
 * caller collects the result later with GetLessonSendResponse.
 */
using System;
using System.Text;
using System.Threading;
using System.IO;
using System.Net;
using System.Collections.Generic;
using System.Linq;
using System.Security.Cryptography;
using System.Text.RegularExpressions;
using Newtonsoft.Json;
using Microsoft.Win32;

namespace pridelio.mobile
{
    /// <summary>
    /// An instance holds one user's session in its fields. Calls made before Login, or after
    /// Logout, go out without an Authorization header.
    /// </summary>
    public class MobileClient
    {
        /// <summary>
        /// Explicit add/remove accessors keep the backing delegate private, so only this class can
        /// raise it. WriteLog is the only place that invokes it.
        /// </summary>
        public delegate void LogHandler(string logText);
        event LogHandler logHandler;
        public event LogHandler Log
        {
            add
            {
                logHandler += value;
            }
            remove
            {
                logHandler -= value;
            }

        }

        /// <summary>
        /// Raised from SendLessonData on the background send thread, not on the caller's thread.
        /// The percentage goes from 0 to 100.
        /// </summary>
        public delegate void SendLessonProgress(string filename, int progress);
        event SendLessonProgress sendLessonProgress;
        public event SendLessonProgress eSendLessonProgress
        {
            add
            {
                sendLessonProgress += value;
            }
            remove
            {
                sendLessonProgress -= value;
            }
        }


        /// <summary>
        /// When true, HttpRequest adds a Device: Mobile header to every JSON call. The multipart
        /// lesson post ignores this flag and passes Mobile as its user agent instead.
        /// </summary>
        public bool mobileClient = false;
        /// <summary>
        /// Null until Login succeeds, and null again after Logout. While it is null, HttpRequest
        /// and MultipartFormDataPost send no Authorization header.
        /// </summary>
        public string authorizationKey = null;
        /// <summary>
        /// Set by Login only when exactly one profile is returned. Methods that build local paths
        /// or teacher ids read userProfile.id without a check, so they throw NullReferenceException
        /// while this is null.
        /// </summary>
        public JSONProfile userProfile = null;

        /// <summary>
        /// FormDataToBytes uses this encoding both for the header text and for its byte counts, so
        /// the two always agree.
        /// </summary>
        readonly Encoding encoding = Encoding.UTF8;
        /// <summary>
        /// These three fields track the one lesson post in flight. MultipartFormDataPost creates
        /// the request and the thread, SendLessonData fills lessonResponse, and
        /// GetLessonSendResponse consumes it and clears it. A new post replaces all three.
        /// </summary>
        HttpWebRequest lessonRequest = null;
        Thread sendThread = null;
        HttpWebResponse lessonResponse = null;

        /// <summary>
        /// Root of the on-disk lesson cache, laid out as localStorage/profileId/lessonId/subfolder.
        /// For example, profile 7 and lesson 42 give .../MobileClient/7/42/studentWork for a
        /// student's own work.
        /// </summary>
        public string localStorage = Path.Combine(Environment.GetFolderPath(Environment.SpecialFolder.LocalApplicationData), "MobileClient");


        /// <summary>
        /// Drops the message when nobody is subscribed or when it is null, for example the absent
        /// body of a GET. Everything else passes through RedactSecrets before it reaches
        /// subscribers.
        /// </summary>
        void WriteLog(string myLogMessage)
        {
            if(logHandler == null)
            {
                return;
            }

            if(myLogMessage == null)
            {
                return;
            }

            logHandler(RedactSecrets(myLogMessage));
        }

        /// <summary>
        /// Masks three kinds of secret before logging, keeping the prefix captured in group 1 and
        /// replacing only the value. For example, 'Authorization: X abc==' becomes 'Authorization:
        /// X ***' and 'DEVICEID=d1&amp;PASSWORD=5f4d' becomes 'DEVICEID=d1&amp;PASSWORD=***'.
        /// </summary>
        string RedactSecrets(string text)
        {
            // Group 1 holds the header name and the scheme word. The next run of non-space
            // characters is masked. This matches the 'Name: value' header lines that FormatRequest
            // produces.
            text = Regex.Replace(text, @"(Authorization:\s*\S+\s+)\S+", "$1***");
            // The match stops at '&' or whitespace, so the query parameters that follow stay
            // readable in the log.
            text = Regex.Replace(text, @"(PASSWORD=)[^&\s]*", "$1***", RegexOptions.IgnoreCase);
            // Only string-valued JSON members named password, newPassword or token are matched.
            // Their value up to the next double quote is replaced.
            return Regex.Replace(text, "(\"(password|newPassword|token)\"\\s*:\\s*\")[^\"]*", "$1***", RegexOptions.IgnoreCase);
        }

        string HttpGet(string myRelativeUri)
        {
            return HttpRequest(myRelativeUri, MyHttpMethod.Get, null);
        }

        /// <summary>
        /// Overload for requests without a body, such as DELETE and the download-complete GET.
        /// </summary>
        string HttpRequest(string myRelativeUri, string myMethod)
        {
            return HttpRequest(myRelativeUri, myMethod, null);
        }

        /// <summary>
        /// Central JSON transport for everything except the multipart lesson post and the blob
        /// transfers. On success it returns the response body as text. On a WebException it returns
        /// the error body the server sent, so callers can still deserialize an errorCode, or null
        /// when no HTTP response arrived at all. Exceptions of other types are not caught and reach
        /// the caller.
        /// </summary>
        string HttpRequest(string myRelativeUri, string myMethod, string myRequest)
        {
            // The relative URI is appended as plain text, so it must already carry its query
            // string and any escaping.
            HttpWebRequest request = (HttpWebRequest)WebRequest.Create(Constants.RootUri + myRelativeUri);
            request.Method = myMethod;
            request.ContentType = "application/json";

            if(authorizationKey != null)
            {
                // The header is a custom scheme word followed by the base64 key built in Login.
                request.Headers.Add("Authorization", string.Format("Pridelio {0}", authorizationKey));
            }

            if(mobileClient)
            {
                request.Headers.Add("Device", "Mobile");
            }

            // Turns off the Expect: 100-continue handshake for this host's service point, so a
            // body is sent right away rather than after an interim reply.
            request.ServicePoint.Expect100Continue = false;
            WebResponse response = null;
            try
            {
                // ContentLength must be set before GetRequestStream is called. It is the UTF-8
                // byte count, not the character count: 'é' is one character but two bytes.
                if (myRequest != null)
                {
                    byte[] buffer = Encoding.UTF8.GetBytes(myRequest);
                    request.ContentLength = buffer.Length;
                    System.IO.Stream requestStream = request.GetRequestStream();
                    requestStream.Write(buffer, 0, buffer.Length);
                    requestStream.Close();
                }

                WriteLog(FormatRequest(request));
                WriteLog(myRequest);
                response = request.GetResponse();
                // The body is read here, before FormatResponse runs, because FormatResponse also
                // reads the response stream. That is why the body is logged on a line of its own.
                string responseStr = ReadStream(response.GetResponseStream());
                WriteLog(FormatResponse((HttpWebResponse)response));
                WriteLog(responseStr);
                response.Close();
                return responseStr;
            }
            catch (System.Net.WebException e)
            {
                WriteLog("EXCEPTION : " + e.Message);
                // response is non-null only if GetResponse itself returned. For HTTP error replies
                // such as 4xx or 5xx, the body therefore comes from e.Response.
                string responseStr = response == null ? null : ReadStream(response.GetResponseStream());
                if (responseStr == null && e.Response != null)
                    responseStr = ReadStream(e.Response.GetResponseStream());
                // No response exists on connection or name-resolution failures, so there is
                // nothing to log or close. In that case the method returns null.
                if (e.Response != null)
                {
                    WriteLog(FormatResponse((HttpWebResponse)e.Response));
                    e.Response.Close();
                }
                return responseStr;
            }
        }

        /// <summary>
        /// Decodes the whole stream with StreamReader's default UTF-8 and does not close the
        /// reader. Callers close the response themselves where they do so.
        /// </summary>
        string ReadStream(Stream s)
        {
            StreamReader reader = new StreamReader(s);
            return reader.ReadToEnd();
        }



        /// <summary>
        /// Sends the lowercase hex MD5 digest of the password's ASCII bytes in place of the plain
        /// text. Login, both registrations, ChangePassword and ChangeLogin all apply this same
        /// transform, so the server can compare their values. A null argument throws before any
        /// request is made.
        /// </summary>
        string HashPassword(string str)
        {
            using (MD5 md5 = MD5.Create())
            {
                // BitConverter gives 'AB-CD-…'. Removing the dashes and lowercasing turns the
                // 16-byte digest into 32 hex characters.
                return BitConverter.ToString(md5.ComputeHash(Encoding.ASCII.GetBytes(str))).Replace("-", string.Empty).ToLower();
            }
        }

        /// <summary>
        /// Produces a REQUEST: line, then 'METHOD uri version' (for example 'GET &lt;uri&gt; 1.1'),
        /// then the header block. RedactSecrets scans that header block for the Authorization
        /// value.
        /// </summary>
        string FormatRequest(HttpWebRequest request)
        {
            StringBuilder sb = new StringBuilder("REQUEST:");
            sb.AppendLine();
            sb.Append(request.Method + " ");
            sb.Append(request.RequestUri + " ");
            sb.AppendLine(request.ProtocolVersion.ToString());
            sb.AppendLine(request.Headers.ToString().Trim());
            return sb.ToString();
        }

        /// <summary>
        /// Reads the response stream itself, so it consumes whatever the caller has not read yet. A
        /// blank line and the body are appended only when that read returns text.
        /// </summary>
        string FormatResponse(HttpWebResponse response)
        {
            StringBuilder sb = new StringBuilder("RESPONSE:");
            sb.AppendLine();
            sb.Append("Status: " + response.ProtocolVersion + " ");
            sb.AppendLine(response.StatusDescription);
            sb.AppendLine(response.Headers.ToString().Trim());
            string content = ReadStream(response.GetResponseStream());
            if (content != null && content.Length > 0)
            {
                sb.AppendLine();
                sb.AppendLine(content);
            }
            return sb.ToString();
        }

        /// <summary>
        /// Logs in with a GET query and, on errorCode 0, builds authorizationKey as base64 of the
        /// ASCII text deviceId + Constants.colon + token. For example, if Constants.colon is ':',
        /// deviceId 'd1' and token 't9' give base64('d1:t9') = 'ZDE6dDk='.
        /// </summary>
        public JSONLoginResponse Login(string userLogin, string password, string deviceId)
        {
            // A null or empty login returns null without sending anything. That is the same value
            // a failure with no server response returns.
            if (userLogin == null)
                return null;
            if (userLogin == string.Empty)
                return null;

            // Only the login is URI-escaped. The password is sent as its hex digest, which is
            // URI-safe.
            string[] parms = new string[] { Constants.Login, Uri.EscapeDataString(userLogin), deviceId, HashPassword(password) };

            string jsonResponse = HttpGet(string.Format("{0}LOGIN={1}&DEVICEID={2}&PASSWORD={3}", parms));
            if (jsonResponse == null)
                return null;

            JSONLoginResponse response = JsonConvert.DeserializeObject<JSONLoginResponse>(jsonResponse);
            // A refusal from the server is returned as-is with its errorCode, and authorizationKey
            // and userProfile stay unchanged.
            if (response == null || response.errorCode != 0)
                return response;

            string token = response.data.token;

            authorizationKey = Convert.ToBase64String(Encoding.ASCII.GetBytes(deviceId + Constants.colon + token));

            // With zero profiles or several, userProfile keeps its previous value. The caller must
            // then assign it before using any method that reads userProfile.id.
            if (response != null && response.data.profiles != null && response.data.profiles.Count == 1)
                userProfile = response.data.profiles[0];
            return response;
        }

        /// <summary>
        /// The key is cleared even when the DELETE fails with a WebException, because HttpRequest
        /// returns in that case instead of throwing. userProfile is left as it was.
        /// </summary>
        public void Logout()
        {
            HttpRequest(Constants.PathSignOut, MyHttpMethod.Delete);
            authorizationKey = null;
        }

        /// <summary>
        /// A null login makes Uri.EscapeDataString throw before any request is sent.
        /// </summary>
        public JSONSimpleResponse ResetPassword(string userLogin)
        {
            string jsonResponse = HttpGet(string.Format(Constants.ResetPassword, Uri.EscapeDataString(userLogin)));
            if (jsonResponse == null)
                return null;
            JSONSimpleResponse response = JsonConvert.DeserializeObject<JSONSimpleResponse>(jsonResponse);
            return response;
        }

        /// <summary>
        /// Same pattern as the other simple getters. Null means no HTTP response arrived, while an
        /// object with a non-zero errorCode means the server refused the request.
        /// </summary>
        public JSONProfileClassesResponse ProfileClasses(int profileId)
        {
            string jsonResponse = HttpGet(string.Format(Constants.ProfileClasses, profileId));
            if (jsonResponse == null)
                return null;
            JSONProfileClassesResponse response = JsonConvert.DeserializeObject<JSONProfileClassesResponse>(jsonResponse);
            return response;
        }

        public JSONClassStudentsResponse ClassStudents(int classId)
        {
            string jsonResponse = HttpGet(string.Format(Constants.ClassStudents, classId));
            if (jsonResponse == null)
                return null;
            JSONClassStudentsResponse response = JsonConvert.DeserializeObject<JSONClassStudentsResponse>(jsonResponse);
            return response;
        }

        public JSONLessonWorkResponse LessonWorkToReview(int lessonId)
        {
            string jsonResponse = HttpGet(string.Format(Constants.LessonWorkList, lessonId));
            if (jsonResponse == null)
                return null;
            JSONLessonWorkResponse response = JsonConvert.DeserializeObject<JSONLessonWorkResponse>(jsonResponse);
            return response;
        }

        /// <summary>
        /// Lists the lesson's own files. DownloadLessonFiles calls this form when its profileId is
        /// 0.
        /// </summary>
        public JSONLessonFilesResponse LessonFiles(int lessonId)
        {
            return GetLessonFiles(string.Format(Constants.LessonFiles, lessonId));
        }

        /// <summary>
        /// Lists one student's submitted work for the lesson. The two-id format fills lessonId
        /// first and studentId second.
        /// </summary>
        public JSONLessonFilesResponse LessonFiles(int lessonId, int studentId)
        {
            return GetLessonFiles(string.Format(Constants.LessonWorkToReview, lessonId, studentId));
        }

        JSONLessonFilesResponse GetLessonFiles(string relativeUri)
        {
            string jsonResponse = HttpGet(relativeUri);
            if (jsonResponse == null)
                return null;
            JSONLessonFilesResponse response = JsonConvert.DeserializeObject<JSONLessonFilesResponse>(jsonResponse);
            return response;
        }
        /// <summary>
        /// Uploads every file in the current profile's studentWork folder, the same folder the
        /// student DownloadLessonFiles fills. Directory.GetFiles throws if that folder does not
        /// exist.
        /// </summary>
        public JSONUploadCompleteResponse UploadLessonFiles(int lessonId, bool sendToTeacher)
        {
            string[] uploadFiles = Directory.GetFiles(Path.Combine(new string[] { localStorage, userProfile.id.ToString(), lessonId.ToString(), "studentWork" }));
            return UploadLessonFiles(uploadFiles, lessonId, sendToTeacher);
        }
        /// <summary>
        /// Teacher side: uploads the folder named after the student's id, as filled by
        /// DownloadLessonFiles(lessonId, profileId, password).
        /// </summary>
        public JSONUploadCompleteResponse UploadLessonFiles(int lessonId, int studentId, bool returnToStudent)
        {
            string[] uploadFiles = Directory.GetFiles(Path.Combine(new string[] { localStorage, userProfile.id.ToString(), lessonId.ToString(), studentId.ToString() }));
            return UploadLessonFiles(uploadFiles, lessonId, studentId, returnToStudent);
        }

        /// <summary>
        /// Passes studentId 0, which selects the student-to-teacher endpoints in the overload
        /// below. sendToTeacher becomes the complete flag of the completion notice.
        /// </summary>
        public JSONUploadCompleteResponse UploadLessonFiles(string[] myUploadFiles, int lessonId, bool sendToTeacher)
        {
            return UploadLessonFiles(myUploadFiles, lessonId, 0, sendToTeacher);
        }

        // teacher or student
        public JSONUploadCompleteResponse UploadLessonFiles(string[] myUploadFiles, int lessonId, int studentId, bool returnToStudent)
        {
            // Makes three kinds of round trip. It POSTs the file names to get a blob URI per name,
            // PUTs each file to its URI, then PUTs the same name list with complete set. It
            // returns null when either server call gets no response, errorCode 30 with the
            // exception message when a blob PUT fails, and the server's own code and message when
            // the first call is refused.
            JSONUploadRequest myUploadInfos = new JSONUploadRequest();
            var myUploadCompleteNotification = new JSONUploadCompleteRequest(); ;

            myUploadInfos.files = new List<JSONUploadFile>();
            myUploadCompleteNotification.files = new List<JSONUploadFile>();
            // Only the completion notice carries the complete flag; the first request lists names
            // alone.
            myUploadCompleteNotification.complete = returnToStudent;

            // Files are matched to blob URIs by file name only, so two paths that share a name in
            // different folders map to the same entry.
            foreach (string uploadFile in myUploadFiles)
            {
                JSONUploadFile file = new JSONUploadFile();
                file.name = Path.GetFileName(uploadFile);
                myUploadInfos.files.Add(file);
                myUploadCompleteNotification.files.Add(file);
            }

            // get blob storage locations
            string myUploadSignRequestJson = JsonConvert.SerializeObject(myUploadInfos);

            // studentId 0 sends the user's own work; any other value returns work to that student.
            // The completion call below repeats this same endpoint choice.
            string relativeUri = studentId == 0 ? string.Format(Constants.LessonUploadTo, lessonId) : string.Format(Constants.LessonUploadReturn, lessonId, studentId);
            string myUploadSignResponseJson = HttpRequest(relativeUri, MyHttpMethod.Post, myUploadSignRequestJson);
            if (myUploadSignResponseJson == null)
                return null;
            JSONUploadResponse myUploadInfoResponse = JsonConvert.DeserializeObject<JSONUploadResponse>(myUploadSignResponseJson);
            if (myUploadInfoResponse == null)
                return null;


            // upload files to blob
            if (myUploadInfoResponse.errorCode == 0)
            {

                // If the server lists no files, nothing is uploaded, but the completion notice is
                // still sent.
                if (myUploadInfoResponse.data != null && myUploadInfoResponse.data.files != null)
                {
                    using (WebClient myBlob = new WebClient())
                    {
                        // Azure Blob Storage requires this header on a Put Blob request to create
                        // a block blob.
                        myBlob.Headers.Add("x-ms-blob-type", "BlockBlob");


                        foreach (string uploadFile in myUploadFiles)
                        {
                            string myBlobUri = null;
                            try
                            {
                                // First throws InvalidOperationException when the server gave no
                                // URI for this name. The catch below turns that into a skip.
                                myBlobUri = myUploadInfoResponse.data.files.First(dataFile => Path.GetFileName(uploadFile) == dataFile.name).uri;

                            }
                            catch (InvalidOperationException)
                            {
                                Console.WriteLine("ignoring upload file; not requested: {0}", uploadFile);
                            }

                            if (myBlobUri != null)
                            {
                                Console.WriteLine("uploading file {0} to {1}", Path.GetFileName(uploadFile), myBlobUri);
                                try
                                {
                                    // The first failed upload ends the method with errorCode 30.
                                    // Later files are not sent and no completion notice goes out.
                                    byte[] myBlobResponse = myBlob.UploadFile(myBlobUri, MyHttpMethod.Put, uploadFile);
                                    Console.WriteLine("upload complete: {0}", Encoding.UTF8.GetString(myBlobResponse));
                                }
                                catch (System.Net.WebException e)
                                {
                                    Console.WriteLine("EXCEPTION : " + e.Message);
                                    if (e.Response != null)
                                        Console.WriteLine("RESPONSE:" + ReadStream(e.Response.GetResponseStream()));
                                    return new JSONUploadCompleteResponse() { errorCode = 30, errorMessage = e.Message };
                                }
                            }
                        }
                    }
                }

                // notify server all complete		
                string myUploadCompleteResponseJson;

                // Same URI as the first request, now called with PUT instead of POST.
                string myUploadCompleteResponseRelativeUri = studentId == 0 ? string.Format(Constants.LessonUploadTo, lessonId) : string.Format(Constants.LessonUploadReturn, lessonId, studentId);
                string myUploadCompleteRequestJson = JsonConvert.SerializeObject(myUploadCompleteNotification);

                Console.WriteLine("Upload complete notification:" + myUploadCompleteRequestJson);

                myUploadCompleteResponseJson = HttpRequest(myUploadCompleteResponseRelativeUri, MyHttpMethod.Put, myUploadCompleteRequestJson);

                if (myUploadCompleteResponseJson == null)
                    return null;

                var myUploadCompleteResponse = JsonConvert.DeserializeObject<JSONUploadCompleteResponse>(myUploadCompleteResponseJson);

                return myUploadCompleteResponse;
            }
            else
            {
                Console.WriteLine("sas token upload fail");
                // Copies the refusal from the URI request into the upload result type, so callers
                // check a single errorCode field.
                var myUploadCompleteResponse = new JSONUploadCompleteResponse();
                myUploadCompleteResponse.errorCode = myUploadInfoResponse.errorCode;
                myUploadCompleteResponse.errorMessage = myUploadInfoResponse.errorMessage;
                return myUploadCompleteResponse;

            }
        }


        /// <summary>
        /// Student and teacher views of a class's lessons use different endpoints. Both return the
        /// same shape, which GetClassLessons parses.
        /// </summary>
        public JSONClassLessonsResponse ClassLessonsStudent(int classId)
        {
            return GetClassLessons(string.Format(Constants.ClassLessonsStudent, classId));
        }

        public JSONClassLessonsResponse ClassLessonsTeacher(int classId)
        {
            return GetClassLessons(string.Format(Constants.ClassLessonsTeacher, classId));
        }


        JSONClassLessonsResponse GetClassLessons(string relativeUri)
        {
            string jsonResponse = HttpGet(relativeUri);
            if (jsonResponse == null)
                return null;
            JSONClassLessonsResponse response = JsonConvert.DeserializeObject<JSONClassLessonsResponse>(jsonResponse);
            return response;
        }

        public JSONSimpleResponse DeleteLesson(int lessonId)
        {
            string jsonResponse = HttpRequest(string.Format(Constants.DeleteLesson, lessonId), MyHttpMethod.Delete);
            if (jsonResponse == null)
                return null;

            JSONSimpleResponse response = JsonConvert.DeserializeObject<JSONSimpleResponse>(jsonResponse);
            return response;
        }

        /// <summary>
        /// The new title travels in a PUT body rather than in the URI, so it needs no escaping.
        /// </summary>
        public JSONLessonEditResponse RenameLesson(int lessonId, string newTitle)
        {
            JSONLessonEditRequest request = new JSONLessonEditRequest();
            request.title = newTitle;
            string lessonEditJson = JsonConvert.SerializeObject(request);

            string jsonResponse = HttpRequest(string.Format(Constants.LessonRename, lessonId), MyHttpMethod.Put, lessonEditJson);

            if (jsonResponse == null)
                return null;

            JSONLessonEditResponse response = JsonConvert.DeserializeObject<JSONLessonEditResponse>(jsonResponse);
            return response;
        }

        // teacher
        public void UploadClassLesson(string uploadFile, string filename, int classId, string lessonTitle)
        {
            // Reads the whole file into memory and starts the post without waiting for it. The
            // access key is sent both as a form field here and as a header in
            // MultipartFormDataPost. Progress arrives through eSendLessonProgress, and
            // GetLessonSendResponse returns the result once the final 100 report has fired.
            var parameters = new Dictionary<string, object>();
            parameters.Add("title", lessonTitle);
            parameters.Add("classId", classId.ToString());
            parameters.Add("Authorization", string.Format("Pridelio {0}", authorizationKey));
            var fileParam = new FileParameter(File.ReadAllBytes(uploadFile), Path.GetFileName(uploadFile), GetContentType(uploadFile));
            parameters.Add("file", fileParam);

            // filename only labels the progress events; the form part's name comes from the path.
            // Constants.LessonCreate must be an absolute URL, because RootUri is not prepended on
            // this path.
            MultipartFormDataPost(uploadFile, filename, Constants.LessonCreate, "Mobile", parameters);
        }

        /// <summary>
        /// Looks up the extension's 'Content Type' value under HKEY_CLASSES_ROOT, which makes this
        /// Windows-only. Registry.GetValue returns the supplied default when the key exists without
        /// that value, and null when the key itself is missing, which is why there are two
        /// fallbacks to application/octet-stream.
        /// </summary>
        string GetContentType(string filename)
        {
            string contentType = null;
            string key = Path.GetExtension(filename);

            string xtype = (string)Registry.GetValue(string.Format(@"HKEY_CLASSES_ROOT\{0}", key), "Content Type", "application/octet-stream");
            if (xtype == null)
                contentType = "application/octet-stream";
            else
                contentType = xtype;
            return contentType;
        }
        /// <summary>
        /// Prepares the request on the caller's thread and hands the body to SendLessonData on a
        /// new thread, returning before any byte is sent. The boundary is '----------' plus the 32
        /// hex digits of a new GUID, so it is unlikely to appear in the file bytes. An unread
        /// earlier lessonResponse is closed and dropped, so a stale result is never reported for
        /// this post.
        /// </summary>
        public void MultipartFormDataPost(string sourceFile, string filename, string postUrl, string userAgent, Dictionary<string, object> postParameters)
        {
            string formDataBoundary = String.Format("----------{0:N}", Guid.NewGuid());
            string contentType = "multipart/form-data; boundary=" + formDataBoundary;

            byte[] formData = FormDataToBytes(postParameters, formDataBoundary);

            // WebRequest.Create returns a non-HTTP request for schemes such as file:, and the
            // as-cast turns that into null.
            lessonRequest = WebRequest.Create(postUrl) as HttpWebRequest;
            if (lessonRequest == null)
            {
                throw new NullReferenceException("request is not a http request");
            }

            // Set up the request properties.
            lessonRequest.Method = MyHttpMethod.Post;
            lessonRequest.ContentType = contentType;
            lessonRequest.UserAgent = userAgent;
            lessonRequest.CookieContainer = new CookieContainer();
            // The whole body length is known in advance, so the request carries a fixed
            // Content-Length instead of chunked encoding.
            lessonRequest.ContentLength = formData.Length;

            if (authorizationKey != null)
            {
                lessonRequest.Headers.Add("Authorization", string.Format("Pridelio {0}", authorizationKey));
            }

            // Thread.Start accepts a single object, so the values are packed in this order.
            // SendLessonData unpacks them by the same positions, and the two must stay in step.
            object[] parms = { sourceFile, filename, postUrl, userAgent, contentType, formData };
            if (lessonResponse != null)
                lessonResponse.Close();
            lessonResponse = null;
            sendThread = new Thread(this.SendLessonData);
            sendThread.Start(parms);
        }

        /// <summary>
        /// Returns null while the send is running, after a failure with no HTTP reply, or once the
        /// result has already been taken. Otherwise it parses the body, closes the response and
        /// clears the field, so a second call returns null.
        /// </summary>
        public JSONSimpleResponse GetLessonSendResponse()
        {
            if (lessonResponse == null)
                return null;

            JSONSimpleResponse response = JsonConvert.DeserializeObject<JSONSimpleResponse>(ReadStream(lessonResponse.GetResponseStream()));
            lessonResponse.Close();
            lessonResponse = null;
            return response;
        }

        /// <summary>
        /// Runs on sendThread. It writes the body in slices, stores the reply (or the error reply
        /// carried by a WebException) in lessonResponse, then reports 100. Any other exception,
        /// including the ThreadAbortException raised by CancelAllLessonSend, runs the finally block
        /// but skips the final report.
        /// </summary>
        void SendLessonData(object data)
        {
            object[] parms = (object[])data;
            string sourceFile = (string)parms[0];
            string filename = (string)parms[1];
            string postUrl = (string)parms[2];
            string userAgent = (string)parms[3];
            string contentType = (string)parms[4];
            byte[] formData = (byte[])parms[5];

            // Each write sends 16384 bytes, and the last slice shrinks to what remains. A
            // 40000-byte body goes out as 16384, 16384 and 7232.
            int bufferSize = 16384;
            int offset = 0, count;

            // Send the request.
            Stream requestStream = null;
            try
            {
                requestStream = lessonRequest.GetRequestStream();
                while (offset < formData.Length)
                {
                    if (offset + bufferSize > formData.Length)
                        bufferSize = formData.Length - offset;

                    requestStream.Write(formData, offset, bufferSize);		// send packet
                    offset += bufferSize;

                    // Integer division gives 0 until offset reaches the full length, so only
                    // slices before the last report progress. For 40000 bytes that is 40 and 81,
                    // and the closing 100 comes below.
                    count = offset / formData.Length;
                    if (count < 1 && sendLessonProgress != null)
                        sendLessonProgress(filename, 100 * offset / formData.Length);	// progress
                }
                requestStream.Close();

                // GetResponse waits for the server's reply. Only after this assignment does
                // GetLessonSendResponse see a result.
                lessonResponse = lessonRequest.GetResponse() as HttpWebResponse;
            }
            catch (System.Net.WebException e)
            {
                // An HTTP error reply still lands in lessonResponse, so its error body can be
                // read. A failure without a reply leaves the field null.
                lessonResponse = e.Response as HttpWebResponse;
            }
            finally
            {
                if (requestStream != null)
                    requestStream.Dispose();
            }

            // Reported after both success and WebException, so 100 means finished, not succeeded.
            if (sendLessonProgress != null)
                sendLessonProgress(filename, 100);   // complete	
        }

        /// <summary>
        /// Serializes the fields as multipart/form-data. Each part starts with --boundary and a
        /// Content-Disposition header. A file part adds its filename and Content-Type before the
        /// raw bytes; any other value is written with its ToString. For example, a lone field
        /// title=Intro with boundary B gives '--B\r\nContent-Disposition: form-data;
        /// name="title"\r\n\r\nIntro\r\n--B--\r\n'.
        /// </summary>
        byte[] FormDataToBytes(Dictionary<string, object> postParameters, string boundary)
        {
            Stream formDataStream = new MemoryStream();
            bool needsCLRF = false;

            foreach (var param in postParameters)
            {
                // A CRLF is written before every part except the first, so parts are separated
                // without a stray leading line break.
                if (needsCLRF)
                    formDataStream.Write(encoding.GetBytes("\r\n"), 0, encoding.GetByteCount("\r\n"));

                needsCLRF = true;

                if (param.Value is FileParameter)
                {
                    FileParameter fileToUpload = (FileParameter)param.Value;
                    // When FileName or ContentType is null, the field key and
                    // application/octet-stream are used in their place.
                    string header = string.Format("--{0}\r\nContent-Disposition: form-data; name=\"{1}\"; filename=\"{2}\"\r\nContent-Type: {3}\r\n\r\n",
                        boundary,
                        param.Key,
                        fileToUpload.FileName ?? param.Key,
                        fileToUpload.ContentType ?? "application/octet-stream");

                    formDataStream.Write(encoding.GetBytes(header), 0, encoding.GetByteCount(header));
                    formDataStream.Write(fileToUpload.File, 0, fileToUpload.File.Length);
                }
                else
                {
                    string postData = string.Format("--{0}\r\nContent-Disposition: form-data; name=\"{1}\"\r\n\r\n{2}",
                        boundary,
                        param.Key,
                        param.Value);
                    formDataStream.Write(encoding.GetBytes(postData), 0, encoding.GetByteCount(postData));
                }
            }

            // Add the end of the request.  Start with a newline
            string footer = "\r\n--" + boundary + "--\r\n";
            formDataStream.Write(encoding.GetBytes(footer), 0, encoding.GetByteCount(footer));

            // Dump the Stream into a byte[]
            formDataStream.Position = 0;
            // The stream is rewound first, and a MemoryStream already holds all its data, so one
            // Read fills the array.
            byte[] formData = new byte[formDataStream.Length];
            formDataStream.Read(formData, 0, formData.Length);
            formDataStream.Close();

            return formData;
        }

        /// <summary>
        /// Blocking download written to localFile. A WebException is passed on to the caller.
        /// </summary>
        public void DownloadFile(string urlSource, string localFile)
        {
            using (WebClient wClient = new WebClient())
            {
                try
                {
                    wClient.DownloadFile(urlSource, localFile);
                }
                catch (System.Net.WebException e)
                {
                    throw e;
                }
            }
        }

        /// <summary>
        /// Student form: downloads into the current profile's studentWork folder, which
        /// UploadLessonFiles(lessonId, sendToTeacher) later uploads from.
        /// </summary>
        public JSONDownloadCompleteResponse DownloadLessonFiles(int lessonId, string password)
        {
            string downloadFolder = Path.Combine(new string[] { localStorage, userProfile.id.ToString(), lessonId.ToString(), "studentWork" });
            try
            {
                return DownloadLessonFiles(lessonId, downloadFolder, password);
            }
            catch (System.Net.WebException se)
            {
                throw se;
            }
        }

        /// <summary>
        /// Teacher form: downloads one student's work into a folder named after that student's id
        /// under the teacher's own profile folder.
        /// </summary>
        public JSONDownloadCompleteResponse DownloadLessonFiles(int lessonId, int profileId, string password)
        {
            string downloadFolder = Path.Combine(new string[] { localStorage, userProfile.id.ToString(), lessonId.ToString(), profileId.ToString() });
            try
            {
                return DownloadLessonFiles(lessonId, profileId, downloadFolder, password);
            }
            catch (System.Net.WebException se)
            {
                throw se;
            }
        }

        /// <summary>
        /// Caller-chosen folder, lesson files only, because profileId is passed as 0.
        /// </summary>
        public JSONDownloadCompleteResponse DownloadLessonFiles(int lessonId, string downloadFolder, string password)
        {
            try
            {
                return DownloadLessonFiles(lessonId, 0, downloadFolder, password);
            }
            catch (System.Net.WebException e)
            {
                throw e;
            }
        }

        /// <summary>
        /// Creates the folder, lists the files, downloads each one, then sends a GET telling the
        /// server the download finished. A WebException on any file stops the remaining files and
        /// reaches the caller. A failed listing returns errorCode 30 and 'download error' when
        /// there was no response, otherwise the server's code and message.
        /// </summary>
        public JSONDownloadCompleteResponse DownloadLessonFiles(int lessonId, int profileId, string downloadFolder, string password)
        {
            Directory.CreateDirectory(downloadFolder);

            // get blob storage locations
            JSONLessonFilesResponse myDownloadInfoResponse = null;
            if (profileId == 0)
            {
                myDownloadInfoResponse = LessonFiles(lessonId);
            }
            else
            {
                myDownloadInfoResponse = LessonFiles(lessonId, profileId);
            }

            // download files from blobstorage
            if (myDownloadInfoResponse != null && myDownloadInfoResponse.errorCode == 0)
            {
                if (myDownloadInfoResponse.data != null && myDownloadInfoResponse.data.files != null)
                {
                    string localPassedFile = null;
                    try
                    {
                        foreach (var myDownload in myDownloadInfoResponse.data.files)
                        {
                            if (myDownload.name == Constants.PasswordPassedFile)
                            {
                                // The file named Constants.PasswordPassedFile is saved one level
                                // up, in the lesson folder shared by all subfolders.
                                // Directory.GetParent of .../7/42/studentWork is .../7/42.
                                localPassedFile = Path.Combine(Directory.GetParent(downloadFolder).FullName, myDownload.name);
                                DownloadFile(myDownload.uri, localPassedFile);
                            }
                            else
                            {
                                // Every other name is checked by ResolveDownloadPath and skipped
                                // when it would land outside downloadFolder.
                                string localFile = ResolveDownloadPath(downloadFolder, myDownload.name);
                                if (localFile == null)
                                {
                                    Console.WriteLine("ignoring download file; outside download folder: {0}", myDownload.name);
                                    continue;
                                }
                                DownloadFile(myDownload.uri, localFile);
                            }
                        }
                    }
                    catch (System.Net.WebException wex)
                    {
                        throw wex;
                    }
                }
                // notify server all complete		
                string myDownloadCompleteResponseJson;

                // profileId again chooses between the own-lesson and the returned-work endpoints,
                // mirroring the listing call above.
                if (profileId == 0)
                {
                    string myDownloadCompleteResponseRelativeUri = string.Format(Constants.LessonDownload, lessonId);
                    myDownloadCompleteResponseJson = HttpRequest(myDownloadCompleteResponseRelativeUri, MyHttpMethod.Get);
                }
                else
                {
                    string myDownloadCompleteResponseRelativeUri = string.Format(Constants.LessonDownloadReturn, lessonId, profileId);
                    myDownloadCompleteResponseJson = HttpRequest(myDownloadCompleteResponseRelativeUri, MyHttpMethod.Get);
                }

                if (myDownloadCompleteResponseJson == null)
                    return null;

                var myDownloadCompleteResponse = JsonConvert.DeserializeObject<JSONDownloadCompleteResponse>(myDownloadCompleteResponseJson);

                return myDownloadCompleteResponse;
            }
            else
            {
                Console.WriteLine("failed to retrieve lesson download info");
                return new JSONDownloadCompleteResponse() { errorCode = myDownloadInfoResponse == null ? 30 : myDownloadInfoResponse.errorCode, errorMessage = myDownloadInfoResponse == null ? "download error" : myDownloadInfoResponse.errorMessage };
            }
        }

        /// <summary>
        /// Keeps downloads inside folder. Both paths are made absolute, the base gets exactly one
        /// trailing separator so a sibling such as 'studentWork2' cannot pass as a prefix, and the
        /// comparison ignores case. For example, folder C:\d\s with name '..\t.txt' resolves to
        /// C:\d\t.txt, which does not start with C:\d\s\, so the method returns null.
        /// </summary>
        string ResolveDownloadPath(string folder, string name)
        {
            string baseFull = Path.GetFullPath(folder).TrimEnd(Path.DirectorySeparatorChar, Path.AltDirectorySeparatorChar) + Path.DirectorySeparatorChar;
            string full = Path.GetFullPath(Path.Combine(folder, name));
            return full.StartsWith(baseFull, StringComparison.OrdinalIgnoreCase) ? full : null;
        }

        // teacher
        public JSONLessonReviewedResponse MarkLessonReviewed(int lessonId, int studentId)
        {
            // Both ids go into the URI of a plain GET; no body is sent.
            string jsonResponse = HttpGet(string.Format(Constants.LessonReviewed, lessonId, studentId));
            if (jsonResponse == null)
                return null;
            JSONLessonReviewedResponse response = JsonConvert.DeserializeObject<JSONLessonReviewedResponse>(jsonResponse);
            return response;
        }

        // teacher
        public JSONClassUpdateResponse CreateClass(string name, string description, Int64 startDate, Int64 endDate)
        {
            // The teacher id comes from userProfile, so Login must have set it. deleteProgress is
            // false in both CreateClass and UpdateClass, and the dates pass through unchanged as
            // UTC epoch milliseconds.
            JSONClassUpdateRequest clas = new JSONClassUpdateRequest();
            clas.teacher = new JSONTeacherId();
            clas.title = name;
            clas.description = description;
            clas.startDate = startDate;		// UTC milliseconds
            clas.endDate = endDate;
            clas.deleteProgress = false;
            clas.teacher.id = userProfile.id;
            string jsonRequest = JsonConvert.SerializeObject(clas);

            string jsonResponse = HttpRequest(Constants.ClassCreate, MyHttpMethod.Put, jsonRequest);
            if (jsonResponse == null)
                return null;
            JSONClassUpdateResponse response = JsonConvert.DeserializeObject<JSONClassUpdateResponse>(jsonResponse);
            return response;
        }

        /// <summary>
        /// Same body as CreateClass, but sent with PUT to the class's own URI. DeleteClass calls
        /// that same URI with DELETE.
        /// </summary>
        public JSONClassUpdateResponse UpdateClass(int classId, string name, string description, Int64 startDate, Int64 endDate)
        {
            JSONClassUpdateRequest request = new JSONClassUpdateRequest();
            request.teacher = new JSONTeacherId();
            request.title = name;
            request.description = description;
            request.startDate = startDate;		// UTC milliseconds
            request.endDate = endDate;
            request.deleteProgress = false;
            request.teacher.id = userProfile.id;
            string jsonRequest = JsonConvert.SerializeObject(request);

            string jsonResponse = HttpRequest(string.Format(Constants.ClassUpdate, classId), MyHttpMethod.Put, jsonRequest);
            if (jsonResponse == null)
                return null;
            JSONClassUpdateResponse response = JsonConvert.DeserializeObject<JSONClassUpdateResponse>(jsonResponse);
            return response;
        }

        // teacher
        public JSONSimpleResponse DeleteClass(int classId)
        {
            string jsonResponse = HttpRequest(string.Format(Constants.ClassUpdate, classId), MyHttpMethod.Delete);
            if (jsonResponse == null)
                return null;

            JSONSimpleResponse response = JsonConvert.DeserializeObject<JSONSimpleResponse>(jsonResponse);
            return response;
        }

        // student
        public JSONClassActivationResponse ActivateClass(string classActivationCode)
        {
            // The code is placed in the URI without escaping, so it must already be URI-safe.
            string jsonResponse = HttpGet(string.Format(Constants.ClassActivate, classActivationCode));
            if (jsonResponse == null)
                return null;

            JSONClassActivationResponse response = JsonConvert.DeserializeObject<JSONClassActivationResponse>(jsonResponse);
            return response;
        }

        /// <summary>
        /// The password is hashed the same way as in Login, so the stored value matches later
        /// logins.
        /// </summary>
        public JSONSimpleResponse RegisterStudent(string userName, string userLogin, string password, string deviceId)
        {
            JSONSignUpRequest request = new JSONSignUpRequest();
            request.name = userName;
            request.login = userLogin;
            request.password = HashPassword(password);
            request.deviceId = deviceId;
            string jsonRequest = JsonConvert.SerializeObject(request);

            string jsonResponse = HttpRequest(Constants.UserRegister, MyHttpMethod.Put, jsonRequest);
            if (jsonResponse == null)
                return null;

            JSONSimpleResponse response = JsonConvert.DeserializeObject<JSONSimpleResponse>(jsonResponse);
            return response;
        }

        /// <summary>
        /// Same body as RegisterStudent. The activation code in the URI is what sets the two
        /// sign-ups apart.
        /// </summary>
        public JSONSimpleResponse RegisterTeacher(string userName, string userLogin, string password, string activationCode, string deviceId)
        {
            JSONSignUpRequest request = new JSONSignUpRequest();
            request.name = userName;
            request.login = userLogin;
            request.password = HashPassword(password);
            request.deviceId = deviceId;
            string jsonRequest = JsonConvert.SerializeObject(request);

            string jsonResponse = HttpRequest(string.Format(Constants.UserActivate, activationCode), MyHttpMethod.Put, jsonRequest);
            if (jsonResponse == null)
                return null;

            JSONSimpleResponse response = JsonConvert.DeserializeObject<JSONSimpleResponse>(jsonResponse);
            return response;
        }


        /// <summary>
        /// Both passwords go as hex digests. The user is identified by the Authorization header, so
        /// Login must come first.
        /// </summary>
        public JSONSimpleResponse ChangePassword(string currentPassword, string newPassword)
        {
            JSONChangePasswdRequest request = new JSONChangePasswdRequest();
            request.password = HashPassword(currentPassword);
            request.newPassword = HashPassword(newPassword);
            string jsonRequest = JsonConvert.SerializeObject(request);

            string jsonResponse = HttpRequest(Constants.PathUserUpdatePassword, MyHttpMethod.Put, jsonRequest);
            if (jsonResponse == null)
                return null;

            JSONSimpleResponse response = JsonConvert.DeserializeObject<JSONSimpleResponse>(jsonResponse);
            return response;
        }

        /// <summary>
        /// Uses the same endpoint as ChangePassword; the body is told apart by carrying login
        /// instead of newPassword.
        /// </summary>
        public JSONSimpleResponse ChangeLogin(string newLogin, string currentPassword)
        {
            JSONChangeLoginRequest request = new JSONChangeLoginRequest();
            request.password = HashPassword(currentPassword);
            request.login = newLogin;
            string jsonRequest = JsonConvert.SerializeObject(request);

            string jsonResponse = HttpRequest(Constants.PathUserUpdatePassword, MyHttpMethod.Put, jsonRequest);
            if (jsonResponse == null)
                return null;

            JSONSimpleResponse response = JsonConvert.DeserializeObject<JSONSimpleResponse>(jsonResponse);
            return response;
        }
        /// <summary>
        /// This GET and the PUT in ChangeProfileInfo share the same profile URI.
        /// </summary>
        public JSONUserProfileResponse UserProfile(int profileId)
        {
            string jsonResponse = HttpGet(string.Format(Constants.ProfileUpdate, profileId));
            if (jsonResponse == null)
                return null;

            JSONUserProfileResponse response = JsonConvert.DeserializeObject<JSONUserProfileResponse>(jsonResponse);
            return response;
        }

        public JSONSimpleResponse ChangeProfileInfo(int profileId, JSONChangeProfileRequest updatedProfileInfo)
        {
            string jsonUpdateProfileRequest = JsonConvert.SerializeObject(updatedProfileInfo);

            string jsonResponse = HttpRequest(string.Format(Constants.ProfileUpdate, profileId), MyHttpMethod.Put, jsonUpdateProfileRequest);
            if (jsonResponse == null)
                return null;

            JSONSimpleResponse response = JsonConvert.DeserializeObject<JSONSimpleResponse>(jsonResponse);
            return response;
        }

        /// <summary>
        /// Aborting the thread raises ThreadAbortException inside SendLessonData. Its finally block
        /// disposes the request stream, the final 100 report is skipped and lessonResponse stays
        /// null. This throws NullReferenceException if no send was ever started, or after an
        /// earlier cancel.
        /// </summary>
        public void CancelAllLessonSend()
        {
            sendThread.Abort();
            sendThread = null;
        }
    }
}
