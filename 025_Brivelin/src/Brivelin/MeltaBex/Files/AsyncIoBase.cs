using System;
using System.IO;
using Brivelin.PrilaZo;
using Brivelin.PrilaZo.Threading;
using Brivelin.MeltaBex.Collections;
using Brivelin.MeltaBex.Public;


namespace Brivelin.MeltaBex.Files
{
    //

    public abstract class AsyncIoBase : ThreadBase
    {
        public abstract override int Run();


        #region METHODS

        /// <summary>
        /// Every IO thread starts with its own data block; the setter lets a client put in a shared
        /// one.
        /// </summary>
        AsyncIoData _Data = new AsyncIoData();

        protected AsyncIoBase()
        {
        }

        #endregion
        //
        #region PROPERTIES

        /// <summary>
        /// Gets the shared information block between the IO thrad and their
        /// client sink of terms: report feedbacks on progress, completion or
        /// abortion of IO process, percentage of processed data etc. 
        /// </summary>
        public AsyncIoData Data
        {
            get { return _Data; }
            set
            {
                _Data = value;
            }
        }
        #endregion
        //
    }
    //

    public class AsyncIoData : SharedProgressData
    {
        /// <summary>
        /// Setters take the base write lock so the IO thread and its client can exchange values
        /// while both are running.
        /// </summary>
        ISceneNode _Scene;
        ISceneNodeList _SceneList;
        //
        string _FileName = string.Empty;
        Stream _FileStream;
        bool _BatchConvert;


        #region METHODS
        /// <summary>
        /// This object is used to share information between the io sink
        /// and its corresponding io thread.
        /// </summary>
        public AsyncIoData() { }
        //
        #endregion
        //

        #region PROPERTIES


        //

        public ISceneNode Scene
        {
            get { return _Scene; }
            set {
                base.WriteLock();
                _Scene = value;
                base.WriteRelease();
            }
        }
        //
        public ISceneNodeList SceneList
        {
            get { return _SceneList; }
            set
            {
                base.WriteLock();
                _SceneList = value;
                base.WriteRelease();
            }
        }

        public string FileName
        {
            get
            {
                base.ReadLock();
                // Returns a clone taken under the read lock; a null name stays null.
                string str = (_FileName == null)? null : (string)_FileName.Clone();
                base.ReadRelease();
                return str;
            }
            set
            {
                base.WriteLock();
                _FileName = value;
                base.WriteRelease();
            }
        }
        /// <summary>
        /// Used when loading from, or writing to the internet.
        /// </summary>
        public Stream FileStream
        {
            get { return _FileStream; }
            set {
                base.WriteLock();
                _FileStream = value;
                base.WriteRelease();
            }
        }

        /// <summary>
        /// Used when more than a file is writen per IO action.
        /// </summary>
        public bool BatchConvert
        {
            get { return _BatchConvert; }
            set {
                base.WriteLock();
                _BatchConvert = value;
                base.WriteRelease();
            }
        }
        #endregion
    }
    //

    public class AsyncIoSink : ThreadSink
    {
        #region METHODS

        /// <summary>
        /// Only loaders that report AsynchronousSupport are accepted; otherwise the constructor
        /// throws ArgumentException. The base receives the loader cast to AsyncIoBase.
        /// </summary>
        public AsyncIoSink(ISceneNodeLoader sceneNodeLoader)
            : base(sceneNodeLoader as AsyncIoBase)
        {
            if (!sceneNodeLoader.AsynchronousSupport)
                throw new ArgumentException(".Construct");
        }

        //

        public AsyncIoSink(ISceneNodeWriter sceneNodeWriter)
            : base(sceneNodeWriter as AsyncIoBase)
        {
            // Same rule for writers: AsynchronousSupport must be true.
            if (!sceneNodeWriter.AsynchronousSupport)
                throw new ArgumentException(".Construct");
        }

        #endregion
        //
        #region PROPERTIES

        //

        public AsyncIoData Data
        {
            // The thread given to the base constructor is expected to be an AsyncIoBase.
            get { return ((AsyncIoBase)base.BaseThread).Data; }
        }
        #endregion
        //
    }
}
