/*
 * Wraps the RFID reader as a base form that powers and opens the device and passes inventory tag
 * data to a delegate on the form's thread. The device callback cuts each result at its first NUL
 * and pushes it into a synchronized queue. A background worker, woken by StartInventory, drains
 * that queue and invokes the inventory delegate for each entry. When a callback result other than
 * "OK" arrives, a pool thread waits for the queue to empty, sets the stop flag so the worker goes
 * back to waiting, and invokes the stop delegate.
 */
using System;
using System.Collections.Generic;
using System.Collections;
using System.Threading;
using System.Windows.Forms;
using NRfidApi;

namespace RF900Demo
{
    /// <summary>
    /// RFID处理类，为接口的抽象类描述
    /// </summary>
    public class myRFID : Form
    {
        #region 委托声明

        /// <summary>
        /// 盘点标签的委托
        /// </summary>
        /// <param name="EpcData"></param>
        public delegate void InventoryDelegate(string EpcData);
        /// <summary>
        /// 停止盘点的委托
        /// </summary>
        public delegate void StopInventoryDelegate();
        #endregion

        #region 字段声明

        /// <summary>
        /// RFID对象设备
        /// </summary>
        public RfidApi device;
        /// <summary>
        /// 存放标签数据的队列
        /// </summary>
        private Queue queTags;
        /// <summary>
        /// 启动盘点的句柄
        /// </summary>
        private AutoResetEvent eventStartInventory;
        /// <summary>
        /// 进行盘点的线程
        /// </summary>
        private Thread threadInventory;

        /// <summary>
        /// 标记是否要停止盘点
        /// </summary>
        private bool bStopInventory;
        /// <summary>
        /// 盘点的委托对象
        /// </summary>
        private InventoryDelegate inventoryDelegate;
        /// <summary>
        /// 停止盘点的委托对象
        /// </summary>
        private StopInventoryDelegate stopInventoryDelegate;
        #endregion

        /// <summary>
        /// 设置盘点的委托对象set属性
        /// </summary>
        public InventoryDelegate SetInventoryDelegate
        {
            // Write-only. The worker reads this field on every dequeue; while it is null, tags are
            // still dequeued but dropped.
            set { this.inventoryDelegate = value; }
        }

        /// <summary>
        /// 设置停止盘点的委托对象set属性
        /// </summary>
        public StopInventoryDelegate SetStopInventoryDelegate
        {
            // Read by CheckCountOfQueueProc. When it is null, the stop flag is still set but no
            // notification is sent.
            set { this.stopInventoryDelegate = value; }
        }
        
        /// <summary>
        /// 申请资源
        /// </summary>
        /// <returns>成功返回true，失败返回false</returns>
        public bool AllocResources()
        {
            // Each failed step undoes the earlier ones in reverse order. A failed Open powers off;
            // a failed SetCallback closes and then powers off. The device field stays assigned
            // even when this returns false.
            RFID_RESULT result;
            
            //初始化RFID对象设备
            device = new RfidApi();
            
            //上电
            result = device.PowerOn();
            if (result != RFID_RESULT.SUCCESS)
            {
                return false;
            }

            //打开设备
            result = device.Open();
            if (result != RFID_RESULT.SUCCESS)
            {
                device.PowerOff();
                return false;
            }

            //注册回调函数
            result = device.SetCallback(CallbackProc);

            if (result != RFID_RESULT.SUCCESS)
            {
                device.Close();
                device.PowerOff();
                return false;
            }

            //发射功率
            device.AirDuty = 100;

            //初始化队列
            bStopInventory = false;
            // The queue, event and worker thread exist only after the device is set up.
            // StartInventory, StopInventory and ReleaseResources assume this method returned true.
            // The callback enqueues while the worker thread dequeues.
            queTags = Queue.Synchronized(new Queue());
            // Starts unsignalled, so the worker blocks until the first StartInventory. Each Set
            // releases one wait and then resets.
            eventStartInventory = new AutoResetEvent(false);
            threadInventory = new Thread(threadInventoryProc);
            // Marked as a background thread, so it does not keep the process alive once the form's
            // message loop ends.
            threadInventory.IsBackground = true;
            threadInventory.Start();
            return true;
        }

        /// <summary>
        /// 释放资源
        /// </summary>
        /// <returns>成功返回true，失败返回false</returns>
        public bool ReleaseResources()
        {
            bool bRes = false;
            // Join waits for the worker to end before its event is closed, so the worker cannot be
            // left waiting on a closed handle.
            threadInventory.Abort();
            threadInventory.Join();
            threadInventory = null;
            eventStartInventory.Close();
            eventStartInventory = null;
            inventoryDelegate = null;

            // The device is closed and then powered off, the reverse of the order used in
            // AllocResources.
            device.Close();
            device.PowerOff();
            return bRes;
        }
        
        /// <summary>
        /// 得到当前时间
        /// </summary>
        /// <returns>返回时间字符串</returns>
        public string GetCurrentTime()
        {
            string strTime = String.Empty;
            DateTime current = DateTime.Now;
            // The year is not padded, and every other field is padded to two digits. For example,
            // month 3, hour 9 and minute 5 give "-03-", "09" and "05".
            strTime = String.Format("{0}-{1}-{2} {3}:{4}:{5}",
                                    current.Year.ToString(), current.Month.ToString().PadLeft(2, '0'), current.Day.ToString().PadLeft(2, '0'),
                                    current.Hour.ToString().PadLeft(2, '0'), current.Minute.ToString().PadLeft(2, '0'), current.Second.ToString().PadLeft(2, '0'));

            return strTime;
        }

        /// <summary>
        /// 开始盘点
        /// </summary>
        /// <returns>成功返回true，失败返回false</returns>
        public bool StartInventory()
        {
            bool bResult = false;
            // The worker is woken only if the device accepts the read. The stop flag is cleared
            // before Set; if Set came first, the worker could see the old true flag and go
            // straight back to waiting.
            RFID_RESULT nResult = device.ReadEpc(false, RFID_READ_TYPE.RFID_READ_TYPE_INVENTORY, null);
            if (nResult == RFID_RESULT.SUCCESS)
            {
                bStopInventory = false;
                eventStartInventory.Set();
                bResult = true; 
            }
            return bResult;
        }

        /// <summary>
        /// 停止盘点
        /// </summary>
        /// <returns>成功返回true，失败返回false</returns>
        public bool StopInventory()
        {
            bool bResult = false;
           //停止盘点
            RFID_RESULT nResult = device.Stop();
            if (nResult == RFID_RESULT.SUCCESS)
            {
                bResult = true;
            }
            else
            {
                bResult = false;
            }

            return bResult;
        }

        /// <summary>
        /// 回调函数接口
        /// </summary>
        /// <param name="CallbackData">回调数据的结构体</param>
        private void CallbackProc(RFIDCALLBACKDATA CallbackData)
        {
            // GetResult receives a 512-character string of NUL characters. The text it holds
            // afterwards is read up to the first NUL.
            string strCallbackData = new string(new char[512]);
            device.GetResult(strCallbackData, CallbackData.CallbackType, CallbackData.wParam, CallbackData.lParam);
            switch (CallbackData.CallbackType)
            {
                case RFID_CALLBACK_TYPE.RFID_CALLBACK_READ_DATA://盘点的回调
                    //将盘点数据传给队列
                    // Enqueued here, in the order the callbacks come, so every tag is queued before
                    // a later finish callback starts the drain check.
                    EnqueueProc(strCallbackData);
                    break;

                case RFID_CALLBACK_TYPE.RFID_CALLBACK_FINISHED://停止盘点的回调
                // FINISHED and every unlisted callback type share this branch. A result of "OK"
                // does nothing. Any other result starts the queue check on a pool thread, so the
                // callback returns without waiting for the queue to drain.
                default:
                    string sCallback = strCallbackData.Substring(0, strCallbackData.IndexOf('\0'));//停止盘点的回调数据
                    if (sCallback.Equals("OK"))//停止盘点成功
                    {
                        break;
                    }
                    else
                    {
                        //启动线程检查队列的数量，若为0则停止盘点
                        ThreadPool.QueueUserWorkItem(new WaitCallback(CheckCountOfQueueProc));
                    }
                    break;
            }
          
        }

        /// <summary>
        /// 检查队列的数据
        /// </summary>
        /// <param name="obj"></param>
        private void CheckCountOfQueueProc(object obj)
        {
            while (true)
            {
                // Yields with Sleep(0) until the queue is empty, so tags already queued reach the
                // inventory delegate before stop is signalled.
                if (queTags.Count < 1)
                {
                    bStopInventory = true;
                    if (this.stopInventoryDelegate != null)
                    {
                        // Invoke blocks this pool thread until the stop delegate has run on the
                        // form's thread.
                        this.Invoke(this.stopInventoryDelegate);
                    }
                    break;
                }
                Thread.Sleep(0);
            }
        }

        /// <summary>
        /// 将盘点数据写入队列
        /// </summary>
        /// <param name="obj">盘点数据对象</param>
        private void EnqueueProc(object obj)
        {
            string strCallbackData = (string)obj;
            string sEpcData = strCallbackData.Substring(0, strCallbackData.IndexOf('\0'));//盘点的数据

            // SetCallback is registered before the queue is created in AllocResources, so a
            // callback arriving in that gap is dropped here.
            if (queTags != null)
            {
                queTags.Enqueue(sEpcData);
            }
        }

        /// <summary>
        /// 进行盘点的线程处理过程
        /// </summary>
        private void threadInventoryProc()
        {
            string sEpcData = null;
            while (true)
            {
                // With no timeout, WaitOne returns only when signalled, so this branch runs once
                // per StartInventory.
                if (eventStartInventory.WaitOne()==true)//开始盘点的等待
                {
                    // Polls rather than blocks: while the queue is empty it spins with Sleep(0)
                    // until the stop flag is set.
                    while (!bStopInventory)
                    {
                        if (queTags.Count > 0)
                        {
                            sEpcData = (string)queTags.Dequeue();
                            if (this.inventoryDelegate != null)
                            {
                                // Invoke runs the delegate on the form's thread and waits for it
                                // to finish, so tags are delivered one at a time in queue order.
                                this.Invoke(this.inventoryDelegate, new object[] { sEpcData });
                            }
                        }
                        Thread.Sleep(0);
                    }
                }
            }
        }
    }
}
